/*
 * Issues a Unicred boleto in two requests. Gerar maps the generic boleto into the API request
 * model and posts it under the beneficiary path built from DeveloperApplicationKey. It treats the
 * raw response text as the title id, then calls Consultar on that id to read back LinhaDigitavel,
 * CodigoBarras, NossoNumero and QRCodePIX. Both calls send the three headers from
 * MontarParameterHeader, so a token in configuracao.Autenticacao, TokenBasic and Cooperativa must
 * be set first. DadosRequisicaoAPI on the boleto is rebuilt on every Gerar call as a text log of
 * the request, selected settings, the response and any error.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Unicred.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using TextoHelper = Evvavex.Util.TextoHelper;

namespace Jalritor.Integracoes.Bancos.Unicred
{
    public class Boleto
    {
        public Entidades.Configuracao configuracao { get; private set; }

        public Boleto(Entidades.Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public Entidades.Boleto Gerar(Entidades.Boleto boleto)
        {
            try
            {
                // Clears the log so each attempt starts a fresh record; every later step only
                // appends to it.
                boleto.DadosRequisicaoAPI = string.Empty;

                var boletoRequest = new Model.Boleto();

                boletoRequest.beneficiarioVariacaoCarteira = ConversorHelper.Int(this.configuracao.VariacaoCarteira);
                // seuNumero and the pagador text fields go through TextoHelper.Substring with the
                // length limits written in each call: 15, 40, 60, 5, 30, 40 and 50.
                boletoRequest.seuNumero = TextoHelper.Substring(boleto.NumeroFinanceiroTitulos, 0, 15);
                boletoRequest.valor = ConversorHelper.Double(boleto.Valor);
                boletoRequest.vencimento = boleto.DataVencimento.ToString("yyyy-MM-dd");

                // 1 sends true and 2 sends false. Any other value leaves null, which the model's
                // NullValueHandling.Ignore drops from the JSON.
                if (this.configuracao.PermiteDescontoTitulos == 1)
                {
                    boletoRequest.indicacaoTituloDescontavel = true;
                }
                else if (this.configuracao.PermiteDescontoTitulos == 2)
                {
                    boletoRequest.indicacaoTituloDescontavel = false;
                }
                else
                {
                    boletoRequest.indicacaoTituloDescontavel = null;
                }

                // Codes 1 and 2 send the day count as text, in calendar or business days. Code 3
                // sends NAO_PROTESTAR with no count. Any other code sets neither field.
                if (boleto.CodigoProtesto == 1)
                {
                    boletoRequest.codigoParaProtesto = "DIAS_CORRIDOS";
                    boletoRequest.diasParaProtesto = boleto.NumeroDiasProtesto.ToString();
                }
                else if (boleto.CodigoProtesto == 2)
                {
                    boletoRequest.codigoParaProtesto = "DIAS_UTEIS";
                    boletoRequest.diasParaProtesto = boleto.NumeroDiasProtesto.ToString();
                }
                else if (boleto.CodigoProtesto == 3)
                {
                    boletoRequest.codigoParaProtesto = "NAO_PROTESTAR";
                }

                // A discount object is created only for a positive amount, always with indicador 1
                // and a fixed value.
                if (boleto.ValorDesconto > 0)
                {
                    boletoRequest.desconto = new Model.Desconto();

                    boletoRequest.desconto.indicador = 1;
                    boletoRequest.desconto.valor = ConversorHelper.Double(boleto.ValorDesconto);
                }

                // juros is always sent. Code 1 carries ValorJurosMora and code 3 carries
                // PorcentagemJurosMora. Code 5 is used when both are zero or less. If either is
                // positive but TipoJurosMora is some other type, codigo stays unset while
                // dataInicio is still filled.
                boletoRequest.juros = new Model.Juros();

                if (boleto.ValorJurosMora > 0 || boleto.PorcentagemJurosMora > 0)
                {
                    if (boleto.TipoJurosMora == TipoDeJurosMora.ValorfixoPorDia)
                    {
                        boletoRequest.juros.codigo = "1";
                        boletoRequest.juros.valor = ConversorHelper.Double(boleto.ValorJurosMora);
                    }
                    else if (boleto.TipoJurosMora == TipoDeJurosMora.TaxaMensal)
                    {
                        boletoRequest.juros.codigo = "3";
                        boletoRequest.juros.valor = ConversorHelper.Double(boleto.PorcentagemJurosMora);
                    }

                    boletoRequest.juros.dataInicio = boleto.DataJurosMora.ToString("yyyy-MM-dd");
                }
                else
                {
                    boletoRequest.juros.codigo = "5";
                }

                boletoRequest.multa = new Model.Multa();

                // multa is always sent. It carries code 2 with date and percentage when
                // PorcentagemMulta is positive, otherwise code 3 alone.
                if (boleto.PorcentagemMulta > 0)
                {
                    boletoRequest.multa.codigo = "2";
                    boletoRequest.multa.dataInicio = boleto.DataMulta.ToString("yyyy-MM-dd");
                    boletoRequest.multa.valor = ConversorHelper.Double(boleto.PorcentagemMulta);
                }
                else
                {
                    boletoRequest.multa.codigo = "3";
                }

                boletoRequest.pagador = new Pagador();
                boletoRequest.pagador.nomeRazaoSocial = TextoHelper.Substring(boleto.Cliente.Nome, 0, 40);
                // A null or empty CNPJ marks the payer as F with the CPF number. Any CNPJ marks J
                // with the CNPJ number, even if CPF is also filled.
                boletoRequest.pagador.tipoPessoa = string.IsNullOrEmpty(boleto.Cliente.CNPJ) ? "F" : "J";
                boletoRequest.pagador.tipoDocumento = string.IsNullOrEmpty(boleto.Cliente.CNPJ) ? "CPF" : "CNPJ";
                boletoRequest.pagador.numeroDocumento = string.IsNullOrEmpty(boleto.Cliente.CNPJ) ? boleto.Cliente.CPF : boleto.Cliente.CNPJ;
                boletoRequest.pagador.nomeFantasia = boleto.Cliente.NomeFantasia;

                // Only the first of comma-separated addresses is sent, and only if it is not
                // empty; a null Email sends none.
                if (!string.IsNullOrEmpty(boleto.Cliente.Email) && boleto.Cliente.Email.Split(',').ToList().First().Length > 0)
                {
                    boletoRequest.pagador.email = boleto.Cliente.Email.Split(',').ToList().First();
                }

                boletoRequest.pagador.endereco = new Endereco();

                boletoRequest.pagador.endereco.logradouro = TextoHelper.Substring(boleto.Cliente.Endereco, 0, 60);

                // A zero or negative number leaves numero unset.
                if (boleto.Cliente.EnderecoNumero > 0)
                {
                    boletoRequest.pagador.endereco.numero = TextoHelper.Substring(boleto.Cliente.EnderecoNumero.ToString(), 0, 5);
                }

                boletoRequest.pagador.endereco.complemento = TextoHelper.Substring(boleto.Cliente.EnderecoComplemento, 0, 30);
                boletoRequest.pagador.endereco.bairro = TextoHelper.Substring(boleto.Cliente.Bairro, 0, 40);
                boletoRequest.pagador.endereco.cidade = TextoHelper.Substring(boleto.Cliente.Cidade, 0, 50);
                boletoRequest.pagador.endereco.uf = boleto.Cliente.UF;
                boletoRequest.pagador.endereco.cep = boleto.Cliente.CEP;

                var strRequest = JsonHelper.SerializeObject(boletoRequest);

                // The creation request also attaches configuracao.Certificado.
                var comunicacao = new Comunicacao(this.configuracao.URLAPIBoletos, $"/beneficiarios/{this.configuracao.DeveloperApplicationKey}/titulos", "");
                comunicacao.asParameterHeader(this.MontarParameterHeader());
                comunicacao.asCertificado(this.configuracao.Certificado);

                boleto.DadosRequisicaoAPI += "Request: " + strRequest + Environment.NewLine;
                // Only these five settings go into the log, so the token, TokenBasic, Login and
                // Senha held in configuracao do not appear in DadosRequisicaoAPI.
                boleto.DadosRequisicaoAPI += "Configuração: " + JsonHelper.SerializeObject(new
                {
                    this.configuracao.Banco,
                    this.configuracao.URLAPIBoletos,
                    this.configuracao.Cooperativa,
                    this.configuracao.VariacaoCarteira,
                    this.configuracao.PermiteDescontoTitulos
                }) + Environment.NewLine;

                // The response body is not parsed; it is stored as IDBoletoAPI and used as the id
                // in the status path.
                var response = comunicacao.PostJsonAsync(strRequest);

                boleto.DadosRequisicaoAPI += "Response: " + response + Environment.NewLine;

                boleto.IDBoletoAPI = response;

                // The status query runs right after creation; Consultar waits and retries while
                // the reply is empty.
                var boletoResponse = this.Consultar(boleto.IDBoletoAPI);

                boleto.LinhaDigitavel = boletoResponse.linhaDigitavel;
                boleto.CodigoBarras = boletoResponse.codBarras;
                boleto.NossoNumero = boletoResponse.nossoNumero;
                boleto.QRCodePIX = boletoResponse.qrCodePix;

                return boleto;
            }
            catch (Exception ex)
            {
                // Failures from any step, including the follow-up status query, land here. The
                // adjusted and raw messages are appended to the log, and the adjusted message is
                // rethrown with the original exception as inner.
                var mensagemErro = ErrosHelper.AjustaMensagemErro(ex.Message);

                boleto.DadosRequisicaoAPI += "Mensagem Erro: " + mensagemErro + Environment.NewLine;
                boleto.DadosRequisicaoAPI += "Exception: " + ex.Message;

                throw new Exception(mensagemErro, ex);
            }
        }

        /// <summary>
        /// Reads a title's status by id. An exactly empty reply triggers up to five more GETs one
        /// second apart, so the worst case is six requests and about five seconds of waiting.
        /// Setting i to 5 ends the loop at the first non-empty reply. A null reply is not retried,
        /// and whatever the last reply holds is deserialized.
        /// </summary>
        public Model.ConsultaBoletoResponse Consultar(string idTituulo)
        {
            try
            {
                var comunicacao = new Comunicacao(this.configuracao.URLAPIBoletos, $"/beneficiarios/{this.configuracao.DeveloperApplicationKey}/titulos/{idTituulo}/status", "");
                comunicacao.asParameterHeader(this.MontarParameterHeader());

                var response = comunicacao.GetAsync();

                if (response == string.Empty)
                {
                    for (int i = 0; i < 5; i++)
                    {
                        Thread.Sleep(1000);

                        response = comunicacao.GetAsync();

                        if (response != string.Empty)
                        {
                            i = 5;
                        }
                    }
                }

                var boletoResponse = JsonHelper.DeserializeObject<Model.ConsultaBoletoResponse>(response);

                return boletoResponse;
            }
            catch (Exception erro)
            {
                throw new Exception(ErrosHelper.AjustaMensagemErro(erro.Message), erro);
            }
        }

        #region [Métodos Privados]

        /// <summary>
        /// Builds the Authorization Bearer, apiKey and cooperativa headers in that order, reading
        /// the values from configuracao as they stand at call time.
        /// </summary>
        private List<ParameterHeader> MontarParameterHeader()
        {
            var retorno = new List<ParameterHeader>();

            ParameterHeader parameterHeader = new ParameterHeader();

            parameterHeader.Name = "Authorization";
            parameterHeader.Value = "Bearer " + this.configuracao.Autenticacao.ChaveTransacao;
            retorno.Add(parameterHeader);

            parameterHeader = new ParameterHeader();

            parameterHeader.Name = "apiKey";
            parameterHeader.Value = this.configuracao.TokenBasic;
            retorno.Add(parameterHeader);

            parameterHeader = new ParameterHeader();

            parameterHeader.Name = "cooperativa";
            parameterHeader.Value = this.configuracao.Cooperativa;
            retorno.Add(parameterHeader);

            return retorno;
        }

        #endregion
    }
}
