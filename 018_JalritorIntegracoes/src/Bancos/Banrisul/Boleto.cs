/*
 * Registers, looks up and writes off boletos on the Banrisul API. Gerar and Consultar first get a
 * bearer token from Login and keep it in _access_token; Baixar fetches no token of its own and
 * relies on the one its Consultar step stores, so the lookup must run before the write-off. Gerar
 * maps an Entidades.Boleto into Model.Boleto and posts it to /boletos. It then copies the
 * digitable line, bar code, nosso número and Pix code back onto the same object, logging the
 * request, settings and response in DadosRequisicaoAPI. Bank rejections become readable text
 * through TratarErro.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Configuracao = Jalritor.Integracoes.Bancos.Entidades.Configuracao;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI;

namespace Jalritor.Integracoes.Bancos.Banrisul
{
    sealed class Boleto
    {
        /// <summary>
        /// Bearer token of the latest call, set by Gerar and Consultar and used by Baixar after its
        /// own Consultar step has filled it.
        /// </summary>
        string _access_token;
        /// <summary>
        /// Environment code sent to the bank through the Description of AmbienteBoleto, "P" or "T".
        /// </summary>
        AmbienteBoleto _ambienteBoleto;

        enum AmbienteBoleto
        {
            [Description("P")]
            Producao,

            [Description("T")]
            Teste
        }

        public Configuracao _configuracao { get; private set; }

        internal Boleto(Configuracao configuracao)
        {
            _configuracao = configuracao;

            // An Ambiente other than Producao or Homologacao matches no case and leaves
            // _ambienteBoleto at its default, Producao, the enum's first member.
            switch (configuracao.Ambiente)
            {
                case Ambiente.Producao:
                    _ambienteBoleto = AmbienteBoleto.Producao;
                    break;
                case Ambiente.Homologacao:
                    _ambienteBoleto = AmbienteBoleto.Teste;
                    break;
            }
        }

        public Entidades.Boleto Gerar(Entidades.Boleto boleto)
        {
            // Cleared first so that a reused object does not carry the log of an earlier attempt;
            // the rest of the method appends to it.
            boleto.DadosRequisicaoAPI = string.Empty;

            // The token is fetched outside the try, so a login failure leaves DadosRequisicaoAPI
            // empty and reaches the caller as Login throws it.
            _access_token = new Login(_configuracao).SolicitarAccessToken();

            try
            {
                Model.Boleto boletoJson = new Model.Boleto();
                boletoJson.ambiente = EnumHelper.RetornaDescricaoDoEnumerado(_ambienteBoleto);

                boletoJson.titulo = new Model.Boleto.Titulo();
                boletoJson.titulo.data_emissao = boleto.DataEmissao.ToString("yyyy-MM-dd");
                boletoJson.titulo.data_vencimento = boleto.DataVencimento.ToString("yyyy-MM-dd");
                boletoJson.titulo.valor_nominal = FormatHelper.ValorDecimalToString(boleto.Valor);
                // The species is the TipoTitulo id of CodigoTipoTitulo written as two digits, e.g.
                // id 2 gives "02".
                boletoJson.titulo.especie = EnumHelper.RetornaIdDoEnumerado<TipoTitulo>(boleto.CodigoTipoTitulo).ToString("00");
                boletoJson.titulo.nosso_numero = boleto.NossoNumero;
                boletoJson.titulo.seu_numero = boleto.NumeroFinanceiroTitulos;
                boletoJson.titulo.id_titulo_empresa = ConversorHelper.String(boleto.CodFinanceiroTitulos);

                // The guarantor block is sent only when a guarantor name is given, and any person
                // type other than Fisica is sent as "J".
                if (!string.IsNullOrEmpty(boleto.NomeAvalista))
                {
                    boletoJson.titulo.sacador = new Model.Boleto.Sacador();
                    // Name and address text go through BancoHelper.RemoveCaracteresInvalidos with
                    // 40 as its second argument, while the document and CEP keep only their
                    // digits.
                    boletoJson.titulo.sacador.nome = BancoHelper.RemoveCaracteresInvalidos(boleto.NomeAvalista, 40);
                    boletoJson.titulo.sacador.cpf_cnpj = TextoHelper.SomenteNumeros(boleto.CNPJCPFAvalista);
                    boletoJson.titulo.sacador.endereco = BancoHelper.RemoveCaracteresInvalidos(boleto.EnderecoAvalista, 40);
                    boletoJson.titulo.sacador.cep = TextoHelper.SomenteNumeros(boleto.CepAvalista);

                    if (boleto.TipoPessoaAvalista == TipoDePessoa.Fisica)
                    {
                        boletoJson.titulo.sacador.tipo_pessoa = "F";
                    }
                    else
                    {
                        boletoJson.titulo.sacador.tipo_pessoa = "J";
                    }
                }

                boletoJson.titulo.pagador = new Model.Boleto.Pagador();
                boletoJson.titulo.pagador.nome = BancoHelper.RemoveCaracteresInvalidos(boleto.Cliente.Nome, 40);
                boletoJson.titulo.pagador.endereco = BancoHelper.RemoveCaracteresInvalidos(boleto.Cliente.Endereco, 40);
                boletoJson.titulo.pagador.cidade = boleto.Cliente.Cidade;
                boletoJson.titulo.pagador.uf = boleto.Cliente.UF;
                boletoJson.titulo.pagador.cep = TextoHelper.SomenteNumeros(boleto.Cliente.CEP);
                boletoJson.titulo.pagador.aceite = boleto.CodigoAceite;

                // The payer's document comes from CPF for Fisica and from CNPJ for any other type,
                // reduced to digits either way.
                if (boleto.Cliente.TipoPessoa == TipoDePessoa.Fisica)
                {
                    boletoJson.titulo.pagador.cpf_cnpj = TextoHelper.SomenteNumeros(boleto.Cliente.CPF);
                    boletoJson.titulo.pagador.tipo_pessoa = "F";
                }
                else
                {
                    boletoJson.titulo.pagador.cpf_cnpj = TextoHelper.SomenteNumeros(boleto.Cliente.CNPJ);
                    boletoJson.titulo.pagador.tipo_pessoa = "J";
                }

                // Partial payment is sent with the same fixed autoriza and codigo values on every
                // boleto, and hibrido.autoriza passes IndicadorPix through unchanged.
                boletoJson.titulo.pag_parcial = new Model.Boleto.PagParcial();
                boletoJson.titulo.pag_parcial.autoriza = 1;
                boletoJson.titulo.pag_parcial.codigo = 3;

                boletoJson.titulo.hibrido = new Model.Boleto.Hibrido();
                boletoJson.titulo.hibrido.autoriza = boleto.IndicadorPix;

                boletoJson.titulo.instrucoes = new Model.Boleto.Instrucoes();

                boletoJson.titulo.instrucoes.juros = new Model.Boleto.Juros();
                // The code is always the TipoDeJurosMora id. Only ValorfixoPorDia adds a value and
                // date, and only TaxaMensal adds a rate and date; any other type sends the code
                // alone.
                boletoJson.titulo.instrucoes.juros.codigo = EnumHelper.RetornaIdDoEnumerado<TipoDeJurosMora>(boleto.TipoJurosMora);
                switch (boleto.TipoJurosMora)
                {
                    case TipoDeJurosMora.ValorfixoPorDia:
                        boletoJson.titulo.instrucoes.juros.valor = FormatHelper.ValorDecimalToString(boleto.ValorJurosMora);
                        boletoJson.titulo.instrucoes.juros.data = boleto.DataJurosMora.ToString("yyyy-MM-dd");
                        break;
                    case TipoDeJurosMora.TaxaMensal:
                        boletoJson.titulo.instrucoes.juros.taxa = FormatHelper.ValorDecimalToString(boleto.PorcentagemJurosMora);
                        boletoJson.titulo.instrucoes.juros.data = boleto.DataJurosMora.ToString("yyyy-MM-dd");
                        break;
                    default:
                        break;
                }

                // No discount block is built when the type is Isento or both amounts are zero.
                // E.g. Valorfixo with ValorDesconto 10 and PorcentagemDesconto 0 is sent with
                // value 10 and the expiry date.
                if (boleto.TipoDesconto != TipoDeDesconto.Isento && (boleto.ValorDesconto > 0 || boleto.PorcentagemDesconto > 0))
                {
                    boletoJson.titulo.instrucoes.desconto = new Model.Boleto.Desconto();
                    boletoJson.titulo.instrucoes.desconto.codigo = EnumHelper.RetornaIdDoEnumerado<TipoDeDesconto>(boleto.TipoDesconto);
                    switch (boleto.TipoDesconto)
                    {
                        case TipoDeDesconto.Valorfixo:
                            boletoJson.titulo.instrucoes.desconto.valor = FormatHelper.ValorDecimalToString(boleto.ValorDesconto);
                            boletoJson.titulo.instrucoes.desconto.data = boleto.DataExpiracaoDesconto.ToString("yyyy-MM-dd");
                            break;
                        case TipoDeDesconto.Percentual:
                            boletoJson.titulo.instrucoes.desconto.taxa = FormatHelper.ValorDecimalToString(boleto.PorcentagemDesconto);
                            boletoJson.titulo.instrucoes.desconto.data = boleto.DataExpiracaoDesconto.ToString("yyyy-MM-dd");
                            break;
                        // The per-day early-payment discount sends a value but no date.
                        case TipoDeDesconto.ValorPorDiaAntecipacao:
                            boletoJson.titulo.instrucoes.desconto.valor = FormatHelper.ValorDecimalToString(boleto.ValorDesconto);
                            break;
                        default:
                            break;
                    }
                }

                // When a fine applies, its date is always sent. The percent form formats
                // PorcentagemMulta with 1 as the extra argument of ValorDecimalToString, and the
                // fixed form formats ValorMulta like the other amounts.
                if (boleto.TipoMulta != TipoDeMulta.Isento)
                {
                    boletoJson.titulo.instrucoes.multa = new Model.Boleto.Multa();
                    boletoJson.titulo.instrucoes.multa.codigo = EnumHelper.RetornaIdDoEnumerado<TipoDeMulta>(boleto.TipoMulta);
                    boletoJson.titulo.instrucoes.multa.data = boleto.DataMulta.ToString("yyyy-MM-dd");
                    switch (boleto.TipoMulta)
                    {
                        case TipoDeMulta.ValorfixoPorDia:
                            boletoJson.titulo.instrucoes.multa.valor = FormatHelper.ValorDecimalToString(boleto.ValorMulta);
                            break;
                        case TipoDeMulta.Percentual:
                            boletoJson.titulo.instrucoes.multa.taxa = FormatHelper.ValorDecimalToString(boleto.PorcentagemMulta, 1);
                            break;
                        default:
                            break;
                    }                    
                }

                // Protest is sent only for a positive code, and the term in days goes only with
                // code 1 and a positive day count, so code 1 with 0 days sends the code alone.
                if (boleto.CodigoProtesto > 0)
                {
                    boletoJson.titulo.instrucoes.protesto = new Model.Boleto.Protesto();
                    boletoJson.titulo.instrucoes.protesto.codigo = boleto.CodigoProtesto;

                    if (boleto.CodigoProtesto == 1 && boleto.NumeroDiasProtesto > 0)
                    {
                        boletoJson.titulo.instrucoes.protesto.prazo = boleto.NumeroDiasProtesto;
                    }
                }
                
                if (boleto.Abatimento > 0)
                {
                    boletoJson.titulo.instrucoes.abatimento = new Model.Boleto.Abatimento();
                    boletoJson.titulo.instrucoes.abatimento.valor = FormatHelper.ValorDecimalToString(boleto.Abatimento);
                }

                // When the boletos URL contains "apidev", the beneficiary code and nosso número
                // are replaced by fixed values. The beneficiary change is written into the shared
                // Configuracao, so it stays for later calls that use it.
                if (_configuracao.URLAPIBoletos.Contains("apidev"))
                {
                    _configuracao.CodigoBeneficiario = "0010000001088";
                    boletoJson.titulo.nosso_numero = "5945864550";
                }

                // Null values are ignored, so any block left unset above, such as sacador,
                // desconto, multa, protesto or abatimento, does not appear in the body.
                string body = JsonHelper.SerializeObject(boletoJson, NullValueHandling.Ignore);

                List<ParameterHeader> headers = new List<ParameterHeader>();
                // The beneficiary code is left-padded with zeros to 13 characters, e.g. "12345"
                // becomes "0000000012345"; a longer code is sent as it is.
                headers.Add(new ParameterHeader() { Name = "bergs-beneficiario", Value = _configuracao.CodigoBeneficiario.PadLeft(13, '0') });
                headers.Add(new ParameterHeader() { Name = "Accept", Value = "application/json" });
                headers.Add(new ParameterHeader() { Name = "Accept-Encoding", Value = "gzip" });

                Comunicacao comunicacao = new Comunicacao(_configuracao.URLAPIBoletos, "/boletos", "");
                comunicacao.asAuthenticationHeaderBaerer(_access_token);
                comunicacao.asParameterHeader(headers);                

                // The log gets the body, then the environment, URLs and beneficiary code, then the
                // response, each on its own line, so after a failure it shows how far the call
                // got.
                boleto.DadosRequisicaoAPI = "Request: " + body + Environment.NewLine;
                boleto.DadosRequisicaoAPI += "Configuração: " + JsonHelper.SerializeObject(new
                {
                    _configuracao.Ambiente,
                    _configuracao.URLAPIOAuth,
                    _configuracao.URLAPIBoletos,
                    _configuracao.CodigoBeneficiario
                }) + Environment.NewLine;

                string response = comunicacao.PostJsonAsync(body);

                boleto.DadosRequisicaoAPI += "Response: " + response + Environment.NewLine;

                // A response without titulo fails here and is caught by the generic handler below.
                // The Pix code is copied only when hibrido exists and its situacao is "A".
                Model.BoletoResponse boletoResponse = JsonHelper.DeserializeObject<Model.BoletoResponse>(response);
                boleto.LinhaDigitavel = boletoResponse.titulo.linha_digitavel;
                boleto.CodigoBarras = boletoResponse.titulo.codigo_barras;
                boleto.IDBoletoAPI = boletoResponse.titulo.nosso_numero;
                if (boletoResponse.titulo.hibrido?.situacao == "A")
                    boleto.QRCodePIX = boletoResponse.titulo.hibrido.copia_cola;
            }
            catch (RequestException reqEx)
            {
                // Bank rejections are rewritten by TratarErro and rethrown as a plain Exception
                // carrying only that text, while the raw RequestException message stays in the
                // log.
                string mensagemErro = TratarErro(reqEx);
                boleto.DadosRequisicaoAPI += "Mensagem Erro: " + mensagemErro + Environment.NewLine;
                boleto.DadosRequisicaoAPI += "RequestException: " + reqEx.Message;
                throw new System.Exception(mensagemErro);
            }
            catch (System.Exception Ex)
            {
                // Any other failure is logged and rethrown with the same message, keeping the
                // original as the inner exception.
                boleto.DadosRequisicaoAPI += "Exception: " + Ex.Message;
                throw new System.Exception(Ex.Message, Ex);
            }

            return boleto;
        }

        /// <summary>
        /// Reads one boleto by nosso número with a GET to /boletos/{nossoNumero} and stores a fresh
        /// token in _access_token that Baixar then reuses; errors are converted as in Gerar.
        /// </summary>
        internal Model.ConsultarResponse Consultar(string nossoNumero)
        {
            _access_token = new Login(_configuracao).SolicitarAccessToken();
            Model.ConsultarResponse consultarResponse = new Model.ConsultarResponse();

            try
            {
                if (_configuracao.URLAPIBoletos.Contains("apidev"))
                {
                    _configuracao.CodigoBeneficiario = "0010000001088";
                    // In the "apidev" environment the number asked for is replaced by a fixed one,
                    // whatever the caller passed.
                    nossoNumero = "5945864550";
                }

                List<ParameterHeader> headers = new List<ParameterHeader>();
                headers.Add(new ParameterHeader() { Name = "bergs-beneficiario", Value = _configuracao.CodigoBeneficiario.PadLeft(13, '0') });

                Comunicacao comunicacao = new Comunicacao(_configuracao.URLAPIBoletos, "/boletos/" + nossoNumero, "");
                comunicacao.asAuthenticationHeaderBaerer(_access_token);
                comunicacao.asParameterHeader(headers);                

                string response = comunicacao.GetAsync();

                consultarResponse = JsonHelper.DeserializeObject<Model.ConsultarResponse>(response);
            }
            catch (RequestException reqEx)
            {
                throw new System.Exception(TratarErro(reqEx));
            }
            catch (System.Exception Ex)
            {
                throw new System.Exception(Ex.Message, Ex);
            }

            return consultarResponse;
        }

        /// <summary>
        /// Writes off a boleto in two steps: a lookup decides whether the write-off is needed, then
        /// a POST with an empty body goes to /boletos/{nossoNumero}/baixar. An empty string means
        /// the work is done or there was nothing to do, and a text means the boleto was not found
        /// at the bank.
        /// </summary>
        internal String Baixar(BoletoCancelamento boletoCancelamento)
        {
            try
            {
                Model.ConsultarResponse consultarResponse = Consultar(boletoCancelamento.NossoNumero);

                // An unknown bank status throws, and the handler below catches it and rethrows it
                // with the same message. Any status other than the default Situacao value returns
                // at once without posting; only the default value goes on to the write-off.
                if (consultarResponse._situacao_banrisul == Model.ConsultarResponse.Situacao.Desconhecido)
                {
                    throw new System.Exception("Boleto está com status desconhecido na rede bancária (campo: status_banrisul).");
                }
                else if (consultarResponse._situacao_banrisul != default(Model.ConsultarResponse.Situacao))
                {
                    return string.Empty;
                }
            }
            catch (System.Exception Ex)
            {
                // Lookup errors whose text contains "Título inexistente" become a returned message
                // instead of an exception.
                if (Ex.Message.Contains("Título inexistente"))
                {
                    return "Boleto não encontrado no Banco.";
                }

                throw new System.Exception(Ex.Message, Ex);
            }

            try
            {
                string nossoNumero = boletoCancelamento.NossoNumero;

                // In the "apidev" environment the write-off uses a different fixed number from the
                // ones Gerar and Consultar use, and the lookup above ran with its own substitute.
                if (_configuracao.URLAPIBoletos.Contains("apidev"))
                {
                    _configuracao.CodigoBeneficiario = "0010000001088";
                    nossoNumero = "264";
                }

                List<ParameterHeader> headers = new List<ParameterHeader>();
                headers.Add(new ParameterHeader() { Name = "bergs-beneficiario", Value = _configuracao.CodigoBeneficiario.PadLeft(13, '0') });
                // Unlike Gerar and Consultar, the write-off also sends the environment code as the
                // bergs-ambiente header.
                headers.Add(new ParameterHeader() { Name = "bergs-ambiente", Value = EnumHelper.RetornaDescricaoDoEnumerado(_ambienteBoleto) });
                headers.Add(new ParameterHeader() { Name = "Accept", Value = "application/json" });
                headers.Add(new ParameterHeader() { Name = "Accept-Encoding", Value = "gzip" });

                Comunicacao comunicacao = new Comunicacao(_configuracao.URLAPIBoletos, "/boletos/" + nossoNumero + "/baixar", "");
                // _access_token was set by the Consultar call at the start of this method.
                comunicacao.asAuthenticationHeaderBaerer(_access_token);
                comunicacao.asParameterHeader(headers);                

                string response = comunicacao.PostJsonAsync(string.Empty);

                // The answer is only parsed. A body that does not parse throws and is wrapped
                // below; on success the method returns an empty string.
                Model.BaixarResponse baixarResponse = JsonHelper.DeserializeObject<Model.BaixarResponse>(response);
            }
            catch (RequestException reqEx)
            {
                throw new System.Exception(TratarErro(reqEx));
            }
            catch (System.Exception Ex)
            {
                throw new System.Exception(Ex.Message, Ex);
            }

            return string.Empty;
        }

        /// <summary>
        /// Joins every occurrence in the bank's error body into one message, with no separator
        /// between them; if the body is not JSON or has no occurrences the raw exception message is
        /// returned.
        /// </summary>
        internal String TratarErro(RequestException reqEx)
        {
            string mensagem = reqEx.Message;

            Model.ErrorResponse errorResponse;
            try
            {
                // The RequestException message is read as the bank's JSON error body.
                errorResponse = JsonHelper.DeserializeObject<Model.ErrorResponse>(mensagem);
            }
            catch (System.Exception)
            {
                return mensagem;
            }

            if (errorResponse?.ocorrencias != null)
            {
                mensagem = string.Empty;

                foreach (Model.ErrorResponse.Ocorrencia ocorrencia in errorResponse.ocorrencias)
                {
                    mensagem += "Codigo: " + ocorrencia.codigo + " Mensagem: " + ocorrencia.mensagem;
                }
            }

            return mensagem;
        }
    }
}
