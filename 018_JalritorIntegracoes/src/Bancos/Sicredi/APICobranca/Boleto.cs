/*
 * Talks to the boleto API at configuracao.URLAPIBoletos. Gerar maps an internal Entidades.Boleto
 * into a Model.Boleto request, POSTs it to /boletos and copies the returned line, barcode, PIX QR
 * code and nossoNumero back onto the same object. Cancelar PATCHes /boletos/{nossoNumero}/baixa,
 * and Consultar lists the day's settled boletos, then fetches each one's details. Every call takes
 * its headers from MontarParameterHeader, so configuracao, including an Autenticacao holding the
 * bearer token, must be filled before any of them runs. Failures are rethrown as a plain Exception
 * whose message comes from ErrosHelper.AjustaMensagemErroBoleto, with the original kept as
 * InnerException.
 */
using System;
using System.Collections.Generic;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Sicredi.APICobranca.Model;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Configuracao = Jalritor.Integracoes.Bancos.Entidades.Configuracao;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;

namespace Jalritor.Integracoes.Bancos.Sicredi.APICobranca
{
	class Boleto
	{
        #region Construtores
        public Boleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }
        #endregion

        #region Propriedades
        /// <summary>
        /// Set once by the constructor and read by every request for the URL, codes and header
        /// values.
        /// </summary>
        public Configuracao configuracao { get; private set; }
        #endregion

        #region Métodos
        /// <summary>
        /// Fills and returns the same instance it receives. On failure it throws, but
        /// DadosRequisicaoAPI on that instance still holds whatever was logged before the failure,
        /// followed by the error lines.
        /// </summary>
        public Entidades.Boleto Gerar(Entidades.Boleto boleto)
        {
            try
            {
                // Reset first so the log describes only this attempt, even when the same object is
                // passed in again.
                boleto.DadosRequisicaoAPI = string.Empty;

				Model.Boleto envioBoleto = new Model.Boleto();
				envioBoleto.tipoCobranca = "HIBRIDO";
				envioBoleto.codigoBeneficiario = configuracao.Cedente;
				envioBoleto.pagador = Pagador(boleto);
                // beneficiarioFinal stays null unless an avalista name is set, and a null value is
                // left out of the JSON.
                if (!string.IsNullOrEmpty(boleto.NomeAvalista)) envioBoleto.beneficiarioFinal = BeneficiarioFinal(boleto);
				envioBoleto.especieDocumento = "DUPLICATA_MERCANTIL_INDICACAO";
				envioBoleto.seuNumero = boleto.NumeroFinanceiroTitulos;
				envioBoleto.dataVencimento = boleto.DataVencimento.ToString("yyyy-MM-dd");

                // Protest takes precedence: if both codes are 6, only diasProtestoAuto is sent. If
                // neither is 6, both fields stay null and are omitted.
                if (boleto.CodigoProtesto == 6)
                    envioBoleto.diasProtestoAuto = boleto.NumeroDiasProtesto;
                else if (boleto.CodigoNegativacao == 6)
                    envioBoleto.diasNegativacaoAuto = boleto.NumeroDiasNegativacao;

                envioBoleto.valor = ConversorHelper.Double(boleto.Valor);

                switch (boleto.TipoDesconto)
                {
                    case TipoDeDesconto.Valorfixo:
                        envioBoleto.tipoDesconto = "VALOR";
                        envioBoleto.valorDesconto1 = ConversorHelper.Double(boleto.ValorDesconto);
                        envioBoleto.dataDesconto1 = boleto.DataExpiracaoDesconto.ToString("yyyy-MM-dd");
                        break;

                    case TipoDeDesconto.Percentual:
                        envioBoleto.tipoDesconto = "PERCENTUAL";
                        envioBoleto.valorDesconto1 = ConversorHelper.Double(boleto.PorcentagemDesconto);
                        envioBoleto.dataDesconto1 = boleto.DataExpiracaoDesconto.ToString("yyyy-MM-dd");
                        break;
                    
                    // This branch sends no valorDesconto1 or dataDesconto1. Instead, the
                    // percentage is turned into a daily amount by dividing by 30.
                    case TipoDeDesconto.ValorPorDiaAntecipacao:
                        envioBoleto.tipoDesconto = "VALOR";
                        if (boleto.PorcentagemDesconto > 0)
                        {
                            // Example: Valor 300 and PorcentagemDesconto 3 give 300*3/100 = 9 and
                            // 9/30 = 0.30. Valor 10 and 1 give 0.1/30 ≈ 0.0033, which rounds to 0
                            // and is nulled on the next line so the field is dropped. Math.Round
                            // breaks ties to the even digit by default.
                            envioBoleto.descontoAntecipado = (double)Math.Round(((boleto.Valor * boleto.PorcentagemDesconto / 100) / 30), 2);
                            if (envioBoleto.descontoAntecipado == 0)
                                envioBoleto.descontoAntecipado = null;
                        }
                        break;

                    case TipoDeDesconto.SemDesconto:
                        envioBoleto.tipoDesconto = "VALOR";
                        break;
                }

                // A fixed amount wins over a percentage when both are positive. With neither,
                // juros is null and tipoJuros is never set, so both are left out.
                if (boleto.ValorJurosMora > 0)
				{
					envioBoleto.tipoJuros = "VALOR";
					envioBoleto.juros = ConversorHelper.Double(boleto.ValorJurosMora);
				}
				else if (boleto.PorcentagemJurosMora > 0)
				{
					envioBoleto.tipoJuros = "PERCENTUAL";
					envioBoleto.juros = ConversorHelper.Double(boleto.PorcentagemJurosMora);				
				}
				else
					envioBoleto.juros = null;

				// Only the percentage is sent. A zero or negative value leaves multa out of the
				// request.
				if (boleto.PorcentagemMulta > 0)
				{
					envioBoleto.multa = ConversorHelper.Double(boleto.PorcentagemMulta);
				}
				else
					envioBoleto.multa = null;

				// Only a positive abatimento is sent; otherwise it keeps its default null.
				if (boleto.Abatimento > 0)
					envioBoleto.abatimento = ConversorHelper.Double(boleto.Abatimento);

				// NullValueHandling.Ignore drops every property still null, which is how the
				// optional fields chosen above stay out of the body.
				var jsonBoleto = JsonHelper.SerializeObject(envioBoleto, NullValueHandling.Ignore);

				Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos", "");
				comunicacao.asMediaType("application/json");
				comunicacao.asParameterHeader(this.MontarParameterHeader());

                boleto.DadosRequisicaoAPI = "Request: " + jsonBoleto + Environment.NewLine;
                // Only these five configuration values are logged; TokenBasic and the bearer token
                // are not part of the anonymous object.
                boleto.DadosRequisicaoAPI += "Configuração: " + JsonHelper.SerializeObject(new { configuracao.URLAPIBoletos, configuracao.Cedente, configuracao.Posto, configuracao.Agencia, configuracao.NaoUtilizarQRCodePix }) + Environment.NewLine;

                // Returns the response body as a string, so the lines below run only once the
                // reply is in hand.
                string RetornoJson = comunicacao.PostJsonAsync(jsonBoleto);
                // Logged before parsing, so a body that fails to deserialize still shows up in
                // DadosRequisicaoAPI.
                boleto.DadosRequisicaoAPI += "Response: " + RetornoJson + Environment.NewLine;
                var RetornoApi = JsonHelper.DeserializeObject<BoletoResponse>(RetornoJson);

                boleto.LinhaDigitavel = RetornoApi.linhaDigitavel;
                boleto.CodigoBarras = RetornoApi.codigoBarras;
                // With NaoUtilizarQRCodePix set, the QR code returned by the API is discarded and
                // an empty string is stored instead.
                if (configuracao.NaoUtilizarQRCodePix)
                    boleto.QRCodePIX = string.Empty;
                else
                    boleto.QRCodePIX = RetornoApi.qrCode;
                boleto.NossoNumero = RetornoApi.nossoNumero.ToString();

                return boleto;

            }
            catch (RequestException ex)
			{
                // ex.Message is handed to the helper as if it were the API's JSON error body; if
                // it doesn't parse, the raw text comes back unchanged.
                string mensagemErro = ErrosHelper.AjustaMensagemErroBoleto(ex.Message);
                boleto.DadosRequisicaoAPI += "Mensagem Erro: " + mensagemErro + Environment.NewLine;
                boleto.DadosRequisicaoAPI += "RequestException: " + ex.Message;
                throw new Exception(mensagemErro, ex);
			}
            catch (Exception ex)
			{
                // Catches parse failures and anything else, logging under the "Exception:" tag
                // instead of "RequestException:".
                string mensagemErro = ErrosHelper.AjustaMensagemErroBoleto(ex.Message);
                boleto.DadosRequisicaoAPI += "Mensagem Erro: " + mensagemErro + Environment.NewLine;
				boleto.DadosRequisicaoAPI += "Exception: " + ex.Message;
                throw new Exception(mensagemErro, ex);
			}
        }

        /// <summary>
        /// Maps boleto.Cliente: CPF is used for Fisica and CNPJ for any other TipoPessoa. The
        /// document is sent as stored, while the CEP goes through TextoHelper.SomenteNumeros.
        /// </summary>
        public Model.Pagador Pagador(Entidades.Boleto boleto)
        {
            Model.Pagador objPagador = new Model.Pagador();
            if (boleto.Cliente.TipoPessoa == TipoDePessoa.Fisica)
            {
                objPagador.tipoPessoa = "PESSOA_FISICA";
                objPagador.documento = boleto.Cliente.CPF;
            }
            else
            {
                objPagador.tipoPessoa = "PESSOA_JURIDICA";
                objPagador.documento = boleto.Cliente.CNPJ;
            }
            // Lengths 40, 40 and 25 are passed to TextoHelper.Substring for name, address and
            // city.
            objPagador.nome = TextoHelper.Substring(boleto.Cliente.Nome, 0, 40);
            objPagador.endereco = TextoHelper.Substring(boleto.Cliente.Endereco, 0, 40);
            objPagador.cidade = TextoHelper.Substring(boleto.Cliente.Cidade, 0, 25);
            objPagador.uf = boleto.Cliente.UF;
            objPagador.cep = TextoHelper.SomenteNumeros(boleto.Cliente.CEP);
            objPagador.telefone = boleto.Cliente.Telefone;
            // Only the first of several semicolon-separated addresses is sent. Split always
            // returns at least one element, so the length check always passes, and a null Email
            // leaves the email out.
            var arrEmails = boleto.Cliente.Email?.Split(';');
            if (arrEmails != null && arrEmails.Length > 0)
                objPagador.email = arrEmails[0];

            return objPagador;
        }

        /// <summary>
        /// Fills only type, document and name, so the remaining Model.BeneficiarioFinal fields stay
        /// null and are omitted. Any TipoPessoaAvalista other than Fisica becomes PESSOA_JURIDICA.
        /// </summary>
        public Model.BeneficiarioFinal BeneficiarioFinal(Entidades.Boleto boleto)
        {
            Model.BeneficiarioFinal objBeneficiarioFinal = new Model.BeneficiarioFinal();
            if (boleto.TipoPessoaAvalista == TipoDePessoa.Fisica)
                objBeneficiarioFinal.tipoPessoa = "PESSOA_FISICA";
            else
                objBeneficiarioFinal.tipoPessoa = "PESSOA_JURIDICA";
            objBeneficiarioFinal.documento = TextoHelper.SomenteNumeros(boleto.CNPJCPFAvalista);
            objBeneficiarioFinal.nome = TextoHelper.Substring(boleto.NomeAvalista, 0, 40);

            return objBeneficiarioFinal;
        }

        /// <summary>
        /// Requests the baixa of the boleto with the given NossoNumero, sending an empty JSON
        /// object as the PATCH body plus the extra codigoBeneficiario header. Success yields an
        /// empty string; any failure is rethrown with the adjusted message.
        /// </summary>
        public string Cancelar(BoletoCancelamento boletoCancelamento)
        {
            try
            {
				Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos/"+ boletoCancelamento.NossoNumero +"/baixa", "");
				comunicacao.asMediaType("application/json");
                comunicacao.asParameterHeader(this.MontarParameterHeader(true));

                string RetornoJson = comunicacao.PatchJsonAsync("{ }");
                var RetornoApi = JsonHelper.DeserializeObject<BoletoResponse>(RetornoJson);

                return string.Empty;
            }
            catch (Exception ex)
            {
                throw new Exception(ErrosHelper.AjustaMensagemErroBoleto(ex.Message), ex);
            }
        }

        /// <summary>
        /// Two-stage lookup: one GET for the settled list filtered by the caller's filtros, then
        /// one GET per item to /boletos for payer name, due date and situation. So n settled
        /// boletos cost n+1 requests.
        /// </summary>
        public List<Entidades.ConsultarBoletoResponse> Consultar(Dictionary<string, object> filtros)
        {
            List<Entidades.ConsultarBoletoResponse> Lista_RetornoBoleto = new List<Entidades.ConsultarBoletoResponse>();
            ConsultarDetalhadoResponse RetornoDetalhado = new ConsultarDetalhadoResponse();
            Dictionary<string, object> filtrosDetalhado = new Dictionary<string, object>();

            try
            {
                Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos/liquidados/dia", "");
				comunicacao.asMediaType("application/json");
				comunicacao.asParameterHeader(this.MontarParameterHeader());
				string RetornoJson = comunicacao.GetAsync(filtros);
				var RetornoApi = JsonHelper.DeserializeObject<ConsultaResponse>(RetornoJson);

                // A reply without items makes this loop throw, and the general catch rethrows that
                // with the adjusted message.
                foreach (var retorno in RetornoApi.items)
                {
                    // A fresh dictionary on each pass, so the detail query carries only this
                    // item's nossoNumero and the beneficiary code.
                    filtrosDetalhado = new Dictionary<string, object>();
                    filtrosDetalhado.Add("codigoBeneficiario", configuracao.Cedente);
                    filtrosDetalhado.Add("nossoNumero", retorno.nossoNumero);

                    comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos", "");
                    comunicacao.asParameterHeader(this.MontarParameterHeader());
                    RetornoJson = comunicacao.GetAsync(filtrosDetalhado);
                    RetornoDetalhado = JsonHelper.DeserializeObject<ConsultarDetalhadoResponse>(RetornoJson);

                    // Amounts and payment date come from the list item, and the rest comes from
                    // the detail reply. DataPagamentoBoleto, DataTarifa and DataPagamento all take
                    // the item's dataPagamento, and Tarifa is always zero.
                    Lista_RetornoBoleto.Add(new Entidades.ConsultarBoletoResponse
                    {
                        Cliente = RetornoDetalhado.pagador.nome,
                        NossoNumero = ConversorHelper.Long(retorno.nossoNumero).ToString(),
                        Valor = retorno.valorLiquidado,
                        DataPagamentoBoleto = ConversorHelper.Date(retorno.dataPagamento),
                        DataTarifa = ConversorHelper.Date(retorno.dataPagamento),
                        DataPagamento = ConversorHelper.Date(retorno.dataPagamento),
                        DataVencimento = ConversorHelper.Date(RetornoDetalhado.dataVencimento),
                        TipoRetorno = RetornoDetalhado.situacao,
                        ValorAtual = retorno.valor,
                        Tarifa = decimal.Zero,
                        Juro = retorno.jurosLiquido,
                        Multa = retorno.multaLiquida,
                        Desconto = retorno.descontoLiquido
                    });
                }

                return Lista_RetornoBoleto;
            }
            catch (RequestException ex)
            {
                throw new Exception(ErrosHelper.AjustaMensagemErroBoleto(ex.Message), ex);
            }
            catch (Exception ex)
			{
                throw new Exception(ErrosHelper.AjustaMensagemErroBoleto(ex.Message), ex);
			}
        }
        #region MontarParameterHeader
        /// <summary>
        /// Builds x-api-key from TokenBasic, Authorization as "Bearer " plus
        /// Autenticacao.ChaveTransacao, posto, and cooperativa from Agencia. Only cancellation adds
        /// codigoBeneficiario. Autenticacao must be non-null, or building the Authorization entry
        /// throws.
        /// </summary>
        public List<ParameterHeader> MontarParameterHeader(bool cancelarBoleto = false)
        {
            List<ParameterHeader> ParameterHeader = new List<ParameterHeader>();
            var parameter = new ParameterHeader();
            parameter.Name = "x-api-key";
            parameter.Value = configuracao.TokenBasic;
            ParameterHeader.Add(parameter);

            // A new ParameterHeader for each entry; reusing one instance would leave every list
            // slot pointing at the same header.
            parameter = new ParameterHeader();
            parameter.Name = "Authorization";
            parameter.Value = "Bearer " + configuracao.Autenticacao.ChaveTransacao;
            ParameterHeader.Add(parameter);

            parameter = new ParameterHeader();
            parameter.Name = "posto";
            parameter.Value = configuracao.Posto;
            ParameterHeader.Add(parameter);

            parameter = new ParameterHeader();
            parameter.Name = "cooperativa";
            parameter.Value = configuracao.Agencia;
            ParameterHeader.Add(parameter);

            if (cancelarBoleto)
            {
                parameter = new ParameterHeader();
                parameter.Name = "codigoBeneficiario";
                parameter.Value = configuracao.Cedente;
                ParameterHeader.Add(parameter);
            }

            return ParameterHeader;
        }
        #endregion
        #endregion
    }
}
