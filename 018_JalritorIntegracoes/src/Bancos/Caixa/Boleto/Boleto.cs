/*
 * Issues and cancels boletos through the bank's collection REST API for the beneficiary named by
 * the configured Cedente. Gerar maps the caller's Entidades.Boleto into the snake_case
 * Model.Boleto through the Retorna* builders and serializes it without null members. It then posts
 * it with the apikey and bearer headers and copies the barcode and digitable line from the
 * response back onto the same object. Each step of the exchange is appended to
 * boleto.DadosRequisicaoAPI, so the caller keeps a log even when the call fails. HTTP failures
 * have their body turned into readable text by RetornaMensagemErro and the error classes at the
 * end of the file, and every failure surfaces as RegraDeNegocioException.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Newtonsoft.Json;
using Jalritor.Integracoes.Bancos.Caixa.Boleto.Model;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Helpers;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using static Evvavex.Util.ConversorHelper;
using static Evvavex.Util.TextoHelper;
using static Evvavex.Serialization.Json.JsonHelper;

namespace Jalritor.Integracoes.Bancos.Caixa.Boleto
{
    /// <summary>
    /// No per-call state is stored on the instance; each call builds its own Comunicacao and its
    /// own header list.
    /// </summary>
    internal sealed class Boleto
    {
        /// <summary>
        /// Supplies Cedente, which appears in both URLs, the API base address, the application key
        /// and the bearer token read by MontarParameterHeader.
        /// </summary>
        private readonly Configuracao _configuracao;
        internal Boleto(Configuracao configuracao) => _configuracao = configuracao;

        internal Entidades.Boleto Gerar(Entidades.Boleto boleto)
        {
            // Reset first so the log describes only this call; every later step appends to it with
            // +=.
            boleto.DadosRequisicaoAPI = string.Empty;

            try
            {
                // AjustaCampos runs inside this call, before anything is logged, so a rejected
                // field leaves only the "Exception:" line in the log.
                var boletoData = MontaBoleto(boleto);
                // NullValueHandling.Ignore drops every null member, such as cpf, an absent multa
                // or descontos, and the unused person of the payer, so they are omitted from the
                // JSON instead of being sent as null.
                var json = boletoData.SerializeObject(NullValueHandling.Ignore);
                // Generation uses the v4 path while Cancelar uses v1; for example, Cedente 123456
                // gives /cobranca-bancaria/v4/beneficiarios/123456/boletos.
                var url = "/cobranca-bancaria/v4/beneficiarios/" + _configuracao.Cedente + "/boletos";
                var comunicacao = new Comunicacao(_configuracao.URLAPIBoletos, url, "")
                    .asMediaType("application/json"); //REQUEST

                comunicacao
                    .asParameterHeader(MontarParameterHeader());

                boleto.DadosRequisicaoAPI += $"Request: {json}" + Environment.NewLine;
                // Only Cedente and the base URL are logged; the apikey and the bearer token are
                // kept out of the log text.
                boleto.DadosRequisicaoAPI += $"Configuração: {new { _configuracao.Cedente, _configuracao.URLAPIBoletos }.SerializeObject()}" + Environment.NewLine;

                // The returned text is the JSON body that is deserialized below; a
                // RequestException raised here goes to the first catch.
                var response = comunicacao.PostJsonAsync(json);

                boleto.DadosRequisicaoAPI += $"Response: {comunicacao?.ToString()}" + Environment.NewLine;
                
                // If the response has no dados_complementares, the dereference below throws
                // NullReferenceException, which lands in the general catch.
                var responseObject = DeserializeObject<BoletoResponse>(response);

                boleto.CodigoBarras = responseObject.dados_complementares.codigo_barras;
                boleto.LinhaDigitavel = responseObject.dados_complementares.linha_digitavel;

                // The same instance that was passed in is returned, now carrying CodigoBarras,
                // LinhaDigitavel and the log.
                return boleto;
            }
            catch (RequestException re)
            {
                // re.Message is handled as the response body, and the status code decides which
                // error class parses it.
                var mensagem =
                    RetornaMensagemErro(re.Message, re.StatusCode);

                boleto.DadosRequisicaoAPI += "Mensagem Erro: " + mensagem + Environment.NewLine;
                
                // The raw exception text is logged after the parsed message, so both forms are
                // kept.
                boleto.DadosRequisicaoAPI += $"RequestException: {re.Message}";
                if (re.InnerException != null && re.InnerException.Message != null)
                    boleto.DadosRequisicaoAPI += Environment.NewLine+$"InnerException: {re.InnerException.Message}";

                
                // This throw is not caught by the catch (Exception) below, because sibling catch
                // clauses do not handle exceptions thrown from one another.
                throw new RegraDeNegocioException(mensagem);
            }
            catch (Exception e)
            {
                // Reached for validation errors from AjustaCampos, for serialization or
                // deserialization failures and for any non-request exception; the original is kept
                // as the inner exception.
                boleto.DadosRequisicaoAPI += $"Exception: {e.Message}";
                if (e.InnerException != null && e.InnerException.Message != null)
                    boleto.DadosRequisicaoAPI += Environment.NewLine+$"InnerException: {e.InnerException.Message}";

                
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        /// <summary>
        /// Posts an empty body to the v1 baixar endpoint for the given NossoNumero and returns an
        /// empty string on success; unlike Gerar, it writes no log. For example, Cedente 123456 and
        /// NossoNumero 789 give .../beneficiarios/123456/boletos/789/baixar.
        /// </summary>
        internal string Cancelar(BoletoCancelamento boletoCancelamento)
        {
            try
            {
                
                var url = "/cobranca-bancaria/v1/beneficiarios/" + _configuracao.Cedente + "/boletos/" +
                          boletoCancelamento.NossoNumero + "/baixar";

                // No media type is set here, unlike the request built in Gerar.
                var comunicacao = new Comunicacao(_configuracao.URLAPIBoletos, url, "");

                comunicacao.asParameterHeader(MontarParameterHeader());
                
                comunicacao.PostJsonAsync("");

                return string.Empty;
            }
            catch (RequestException re)
            {
                // HTTP failures get the same status-based message mapping as in Gerar.
                throw new RegraDeNegocioException(RetornaMensagemErro(re.Message, re.StatusCode));
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        /// <summary>
        /// Sends two headers: apikey with the developer application key, and authorization with
        /// "Bearer " followed by the transaction key, so a key abc gives "Bearer abc".
        /// </summary>
        private List<ParameterHeader> MontarParameterHeader()
        {
            var listParameterHeaders = new List<ParameterHeader>();

            var apikeyHeader = new ParameterHeader();
            apikeyHeader.Name = "apikey";
            apikeyHeader.Value = _configuracao.DeveloperApplicationKey;
            listParameterHeaders.Add(apikeyHeader);

            var autorizationHeader = new ParameterHeader();
            autorizationHeader.Name = "authorization";
            autorizationHeader.Value = "Bearer " + _configuracao.Autenticacao.ChaveTransacao;
            listParameterHeaders.Add(autorizationHeader);

            return listParameterHeaders;
        }

        private Model.Boleto MontaBoleto(Entidades.Boleto boleto)
        {
            // cpf is left null and the beneficiary's CNPJ is sent instead. numero_documento and
            // identificacao_empresa both come from NumeroFinanceiroTitulos, but AjustaCampos
            // checks and cuts them differently. flag_aceite takes the first character of
            // CodigoAceite ("Sim" gives 'S') and falls back to 'N' when it is blank. tipo_especie,
            // codigo_moeda and valor_iof are fixed constants.
            var boletoModel = new Model.Boleto
            {
                dados_cadastrais = new DadosCadastrais
                {
                    cpf = null,
                    cnpj = Long(boleto.CNPJBeneficiario),
                    nosso_numero = Long(boleto.NossoNumero),
                    numero_documento = boleto.NumeroFinanceiroTitulos,
                    data_vencimento = boleto.DataVencimento.ToString("yyyy-MM-dd"),
                    valor = boleto.Valor,
                    tipo_especie = 2,
                    flag_aceite = string.IsNullOrWhiteSpace(boleto.CodigoAceite) ? 'N' : boleto.CodigoAceite.First(),
                    data_emissao = boleto.DataEmissao.ToString("yyyy-MM-dd"),
                    valor_abatimento = boleto.ValorAbatimento,
                    codigo_moeda = 9,
                    valor_iof = 0,
                    identificacao_empresa = boleto.NumeroFinanceiroTitulos,
                    carteira = RetornaCarteira(boleto),
                    juros_mora = RetornaJurosMora(boleto),
                    pos_vencimento = RetornaPosVencimento(boleto),
                    pagador = RetornaPagador(boleto),
                    beneficiario_final = RetornaBeneficiario(boleto),
                    pagamento = RetonaPagamento(),
                    multa = RetornaMulta(boleto),
                    descontos = RetornaDesconto(boleto)
                }
            };

            // The range checks run after every field is filled, so they see the final values; any
            // violation throws a plain Exception.
            boletoModel.dados_cadastrais.AjustaCampos();

            return boletoModel;
        }

        /// <summary>
        /// Maps the interest settings to the API's tipo strings; only the chosen type's fields are
        /// set, and the rest stay null and are omitted.
        /// </summary>
        private JurosMora RetornaJurosMora(Entidades.Boleto boleto)
        {
            var jurosMora = new JurosMora();

            // With no positive value and no positive percentage, interest is switched off whatever
            // type was chosen; this writes back to the caller's boleto.
            if (boleto.ValorJurosMora <= 0 && boleto.PorcentagemJurosMora <= 0)
                boleto.TipoJurosMora = TipoDeJurosMora.Dispensar;

            // A TipoJurosMora outside these cases leaves every field null, so the object
            // serializes as an empty JSON object.
            switch (boleto.TipoJurosMora)
            {
                // Dispensar and Isento both send ISENTO with no date, amount or percentage.
                case TipoDeJurosMora.Dispensar:
                case TipoDeJurosMora.Isento:
                    jurosMora.tipo = "ISENTO";
                    break;
                case TipoDeJurosMora.ValorfixoPorDia:
                    jurosMora.tipo = "VALOR_POR_DIA";
                    // Interest starts the day after DataJurosMora, so a DataJurosMora on the 10th
                    // sends the 11th in yyyy-MM-dd form.
                    jurosMora.data = boleto.DataJurosMora.AddDays(1).ToString("yyyy-MM-dd");
                    jurosMora.valor = ConversorHelper.Decimal(boleto.ValorJurosMora);
                    break;
                // The monthly rate sends percentual and leaves valor null.
                case TipoDeJurosMora.TaxaMensal:
                    jurosMora.tipo = "TAXA_MENSAL";
                    jurosMora.data = boleto.DataJurosMora.AddDays(1).ToString("yyyy-MM-dd");
                    jurosMora.percentual = boleto.PorcentagemJurosMora;
                    break;
            }

            return jurosMora;
        }

        private PosVencimento RetornaPosVencimento(Entidades.Boleto boleto)
        {
            var posVencimento = new PosVencimento();

            // CodigoProtesto 1 means protest after NumeroDiasProtesto days; any other code,
            // including 0, sends DEVOLVER with a fixed 999 days.
            if (boleto.CodigoProtesto == 1)
            {
                posVencimento.acao = "PROTESTAR";
                posVencimento.numero_dias = boleto.NumeroDiasProtesto;
            }
            else
            {
                posVencimento.acao = "DEVOLVER";
                posVencimento.numero_dias = 999;
            }

            return posVencimento;
        }


        private Pagador RetornaPagador(Entidades.Boleto boleto)
        {
            var pagador = new Pagador();

            // A positive CNPJ makes the payer a legal entity, and otherwise the CPF is sent as a
            // natural person, so a payer with both numbers is sent as a company. The other person
            // object stays null and is omitted.
            if (Long(boleto.Cliente.CNPJ) > 0)
            {
                pagador.pessoa_juridica = new PessoaJuridica();
                pagador.pessoa_juridica.cnpj = Long(boleto.Cliente.CNPJ);
                pagador.pessoa_juridica.razao_social = RemoveCaracteres(boleto.Cliente.Nome, 40);
            }
            else
            {
                pagador.pessoa_fisica = new PessoaFisica();
                pagador.pessoa_fisica.cpf = Long(boleto.Cliente.CPF);
                pagador.pessoa_fisica.nome = RemoveCaracteres(boleto.Cliente.Nome, 40);
            }

            // Texts lose accents and special characters and are cut to the limits passed: 40 for
            // the street, 15 for the district and 15 for the city. UF is sent unchanged.
            pagador.endereco = new Endereco();
            pagador.endereco.logradouro = RemoveCaracteres(boleto.Cliente.Endereco, 40);
            pagador.endereco.bairro = RemoveCaracteres(boleto.Cliente.Bairro, 15);
            pagador.endereco.cidade = RemoveCaracteres(boleto.Cliente.Cidade, 15);
            pagador.endereco.uf = boleto.Cliente.UF;
            // Only the digits of the CEP are kept before the conversion to int.
            pagador.endereco.cep = Int(SomenteNumeros(boleto.Cliente.CEP));

            return pagador;
        }

        /// <summary>
        /// The final beneficiary is always sent as a legal entity, with the same CNPJ as
        /// dados_cadastrais.cnpj and a name cut to 40 characters.
        /// </summary>
        private BeneficiarioFinal RetornaBeneficiario(Entidades.Boleto boleto)
        {
            var beneficiarioFinal = new BeneficiarioFinal();

            beneficiarioFinal.pessoa_juridica = new PessoaJuridica();
            beneficiarioFinal.pessoa_juridica.cnpj = Long(boleto.CNPJBeneficiario);
            beneficiarioFinal.pessoa_juridica.razao_social = RemoveCaracteres(boleto.NomeBeneficiario, 40);
            beneficiarioFinal.pessoa_fisica = null;

            return beneficiarioFinal;
        }


        /// <summary>
        /// The fine is sent only as a percentage. A PorcentagemMulta of zero or less returns null,
        /// so multa is left out of the JSON. valor stays null, so only data and percentual go out.
        /// </summary>
        private Multa RetornaMulta(Entidades.Boleto boleto)
        {
            if (boleto.PorcentagemMulta <= 0) return null;

            var multa = new Multa();
            multa.data = boleto.DataMulta.ToString("yyyy-MM-dd");
            multa.percentual = boleto.PorcentagemMulta;
            multa.valor = null;

            return multa;
        }

        /// <summary>
        /// Returns at most one discount; SemDesconto and any unlisted type return null, so
        /// descontos is omitted.
        /// </summary>
        private List<Desconto> RetornaDesconto(Entidades.Boleto boleto)
        {
            var listDesconto = new List<Desconto>();
            var desconto = new Desconto();

            switch (boleto.TipoDesconto)
            {
                case TipoDeDesconto.SemDesconto:
                    return null;
                // The two ATE_DATA types use the due date as the discount limit date, while the
                // antecipação types below send no date.
                case TipoDeDesconto.Valorfixo:
                    desconto.tipo = "VALOR_FIXO_ATE_DATA";
                    desconto.valor = boleto.ValorDesconto;
                    desconto.data = boleto.DataVencimento.ToString("yyyy-MM-dd");
                    break;
                case TipoDeDesconto.Percentual:
                    desconto.tipo = "PERCENTUAL_ATE_DATA";
                    desconto.percentual = boleto.PorcentagemDesconto;
                    desconto.data = boleto.DataVencimento.ToString("yyyy-MM-dd");
                    break;
                case TipoDeDesconto.ValorPorDiaAntecipacao:
                    desconto.tipo = "VALOR_ANTECIPACAO_DIA_CORRIDO";
                    desconto.valor = boleto.ValorDesconto;
                    break;
                case TipoDeDesconto.ValorPorAntecipacaoDiaUtil:
                    desconto.tipo = "VALOR_ANTECIPACAO_DIA_UTIL";
                    desconto.valor = boleto.ValorDesconto;
                    break;
                case TipoDeDesconto.PercentualAntecipacaoDiaCorrido:
                    desconto.tipo = "PERCENTUAL_ANTECIPACAO_DIA_CORRIDO";
                    desconto.percentual = boleto.PorcentagemDesconto;
                    break;
                default:
                    return null;
            }

            listDesconto.Add(desconto);

            return listDesconto;
        }

        /// <summary>
        /// Fixed payment rule: no divergent amount is accepted, partial payment is off, and one
        /// payment is allowed.
        /// </summary>
        private Pagamento RetonaPagamento()
        {
            var pagamento = new Pagamento();
            pagamento.tipo = "NAO_ACEITA_VALOR_DIVERGENTE";
            pagamento.flag_pagamento_parcial = "N";
            pagamento.quantidade_permitida = 1;
            return pagamento;
        }

        
        /// <summary>
        /// NumeroCarteira 1 to 5 select a wallet name; any other number, including 0, falls back to
        /// COBRANCA_SIMPLES.
        /// </summary>
        private string RetornaCarteira(Entidades.Boleto boleto)
        {
            switch (boleto.NumeroCarteira)
            {
                case 1:
                    return "COBRANCA_SIMPLES";
                case 2:
                    return "COBRANCA_VINCULADA";
                case 3:
                    return "COBRANCA_CAUCIONADA";
                case 4:
                    return "COBRANCA_DESCONTADA";
                case 5:
                    return "COBRANCA_CESSAO";
                default:
                    return "COBRANCA_SIMPLES";
            }
        }

        /// <summary>
        /// Null becomes an empty string first. Accents are removed before the special-character
        /// pass, which is given 0 and tamanho.
        /// </summary>
        private string RemoveCaracteres(string texto, int tamanho)
        {
            var resultado = string.Empty;

            if (texto == null)
                texto = string.Empty;

            resultado = RemoveAcentos(texto);
            resultado = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(resultado, 0, tamanho);

            return resultado;
        }

        /// <summary>
        /// Builds the user-facing text from an error body; any failure to parse falls back to the
        /// raw text through the catch.
        /// </summary>
        private static String RetornaMensagemErro(String json, HttpStatusCode? status)
        {
            try
            {
                switch (status)
                {
                    // 402, statuses not listed and a null status use the raw text, or a default
                    // sentence when that text is blank.
                    case HttpStatusCode.PaymentRequired:
                        return new BoletoResponseErrorIndefinido(json).GeraMensagemErro();
                    // 400 is parsed as a list of business errors.
                    case HttpStatusCode.BadRequest:
                        return DeserializeObject<BoletoResponseListaErrorNegocial>(json).GeraMensagemErro();
                    // 401, 403, 404 and 500 are parsed as a negocial and integracao pair.
                    case HttpStatusCode.Unauthorized:
                    case HttpStatusCode.Forbidden:
                    case HttpStatusCode.NotFound:
                    case HttpStatusCode.InternalServerError:
                        return DeserializeObject<BoletoResponseError>(json).GeraMensagemErro();
                    default:
                        return new BoletoResponseErrorIndefinido(json).GeraMensagemErro();
                }
            }
            catch (Exception)
            {
                return new BoletoResponseErrorIndefinido(json).GeraMensagemErro();
            }
        }
    }

    /// <summary>
    /// Response object read by Gerar, which uses only codigo_barras and linha_digitavel from it.
    /// </summary>
    internal sealed class BoletoResponse
    {
        [JsonProperty]
        internal DadosComplementares dados_complementares { get; set; }
    }

    internal sealed class DadosComplementares
    {
        [JsonProperty]
        internal string codigo_barras { get; set; }
        [JsonProperty]
        internal string linha_digitavel { get; set; }
        [JsonProperty]
        internal string url { get; set; }
        [JsonProperty]
        internal long nosso_numero { get; set; }
        [JsonProperty]
        internal string qrcode { get; set; }
        [JsonProperty]
        internal string url_qrcode { get; set; }
    }


    /// <summary>
    /// Joins both parts on separate lines. The nested messages already carry their own prefix, so a
    /// negocial "x" becomes "Negocial: Negocial: x". A non-null part always passes the blank check,
    /// because its text starts with that prefix.
    /// </summary>
    public sealed class BoletoResponseError: BoletoResponseErrorGenerico
    {
        public BoletoResponseErrorNegocial negocial { get; set; }
        public BoletoResponseErrorIntegracao integracao { get; set; }

        public string GeraMensagemErro()
        {
            var mensagem = string.Empty;

            if (!string.IsNullOrWhiteSpace(negocial?.GeraMensagemErro()))
                mensagem += "Negocial: " + negocial.GeraMensagemErro() + Environment.NewLine;

            if (!string.IsNullOrWhiteSpace(integracao?.GeraMensagemErro()))
                mensagem += "Integração: " + integracao.GeraMensagemErro();

            return mensagem;
        }
    }

    public sealed class BoletoResponseErrorNegocial: BoletoResponseErrorGenerico
    {
        public string origem { get; set; }
        public string codigo { get; set; }
        public string mensagem { get; set; }

        /// <summary>
        /// Returns the bare prefix even when mensagem is null.
        /// </summary>
        public string GeraMensagemErro()
        {
            return "Negocial: " + mensagem;
        }
    }
    public sealed class BoletoResponseErrorIntegracao: BoletoResponseErrorGenerico
    {
        public string codigo { get; set; }
        public string mensagem { get; set; }
        public string excecao  { get; set; }

        public string GeraMensagemErro()
        {
            return "Integração: " + mensagem;
        }
    }
    /// <summary>
    /// A null or empty list gives a fixed sentence. Otherwise each error follows "Negocial: " on
    /// its own line, so errors "a" and "b" give "Negocial: a", a newline, "b" and a newline.
    /// </summary>
    public sealed class BoletoResponseListaErrorNegocial: BoletoResponseErrorGenerico
    {
       public List<BoletoResponseErroNegocialV2> negocial { get; set; }
       public string GeraMensagemErro()
       {
           var mensagem = "Negocial: ";
           if (negocial != null && negocial.Count > 0)
           {
               foreach (var erro in negocial)
               {
                   mensagem += erro.GeraMensagemErro();
                   mensagem += Environment.NewLine;
               }

               return mensagem;
           }
           return "Erro interno do banco impediu a emissão do boleto.";
       }
    }
    
    public sealed class BoletoResponseErroNegocialV2: BoletoResponseErrorGenerico
    {
        public string origem { get; set; }
        public string codigo_retorno { get; set; }
        public string mensagem_retorno { get; set; }

        public string GeraMensagemErro()
        {
            return mensagem_retorno;
        }
    }
    /// <summary>
    /// Wraps raw text; the default sentence is kept only when the argument is null, empty or
    /// whitespace.
    /// </summary>
    public sealed class BoletoResponseErrorIndefinido : BoletoResponseErrorGenerico
    {
        public String mensagem = "Ocorreu um erro indeterminado ao gerar o boleto.";
        public BoletoResponseErrorIndefinido(String mensagem)
        {
            this.mensagem = string.IsNullOrWhiteSpace(mensagem) ? this.mensagem : mensagem;
        }

        public string GeraMensagemErro()
        {
            return mensagem;
        }

    }

}
