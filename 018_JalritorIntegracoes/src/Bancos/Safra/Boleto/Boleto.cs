/*
 * Issues a boleto through the Safra API. Emitir converts the shared boleto entity into the request
 * model and posts it as JSON with a fresh correlation id and a bearer key. It then copies the
 * returned number and barcode back onto the same entity. Along the way it appends the request, the
 * masked configuration, the response and any error text to boleto.DadosRequisicaoAPI. Failures
 * caught in Emitir leave as a RegraDeNegocioException, and HTTP failures first go through
 * RetornaMensagemErro, which picks an error model by status code and turns the body into a
 * readable message.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Safra.Boleto.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Http;
namespace Jalritor.Integracoes.Bancos.Safra.Boleto
{
    public sealed class Boleto
    {
        /// <summary>
        /// Status 422 cast to the enum so RetornaMensagemErro can use it as a case label.
        /// </summary>
        private const HttpStatusCode UnprocessableEntity = (HttpStatusCode)422;

        public Configuracao configuracao { get; private set; }

        public Boleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Changes and returns the same boleto instance; on success NossoNumero and CodigoBarras
        /// are replaced by the bank's values. DadosRequisicaoAPI is cleared first so reusing an
        /// instance does not carry an older log forward.
        /// </summary>
        public Entidades.Boleto Emitir(Entidades.Boleto boleto)
        {
            try
            {
                boleto.DadosRequisicaoAPI = string.Empty;

                // Model checks throw here, for example an agency over five digits or a non-numeric
                // account. They reach the last catch, which keeps their message.
                Model.Boleto safraBoleto = MontaBoleto(boleto);

                // Null properties are left out of the JSON. The AjustaCampos methods rely on this:
                // setting a zero discount, fine or day count to null drops it from the request.
                string safraBoletoAsJson = JsonHelper.SerializeObject(safraBoleto, NullValueHandling.Ignore);
                var comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos").asMediaType("application/json");
                comunicacao.asParameterHeader(MontarParameterHeader());

                boleto.DadosRequisicaoAPI = "Request: " + safraBoletoAsJson + Environment.NewLine;
                // Any text equal to the transaction key anywhere in the serialized configuration
                // becomes ***, not just the key field itself.
                boleto.DadosRequisicaoAPI += "Configuração: " + OcultaChaveTransacao(JsonHelper.SerializeObject(configuracao)) + Environment.NewLine;
                var response = comunicacao.PostJsonAsync(safraBoletoAsJson);
                // The raw response is logged before parsing, so a body that fails to deserialize
                // is still recorded, and the generic catch then appends its exception text.
                boleto.DadosRequisicaoAPI += "Response: " + response + Environment.NewLine;

                var bradesco = JsonHelper.DeserializeObject<BoletoResponse>(response);
                // Pads the bank's number to nine digits, e.g. 12345 becomes "000012345".
                boleto.NossoNumero = bradesco.data.numero.ToString("000000000");
                boleto.CodigoBarras = bradesco.data.codigoBarras;
                return boleto;
            }
            catch (RequestException ex)
            {
                // The status code selects which error shape the body is read as. A body that does
                // not match that shape falls back to the generic message for the raw body.
                string erro;
                try
                {
                    erro = RetornaMensagemErro(ex.Message, ex.StatusCode);
                }
                catch (Exception)
                {
                    erro = new BoletoResponseErrorIndefinido(ex.Message).GeraMensagemErro();
                }
                // The readable message is logged first, then the raw body carried by the
                // exception.
                boleto.DadosRequisicaoAPI += "Mensagem Erro: " + erro + Environment.NewLine;
                boleto.DadosRequisicaoAPI += "RequestException: " + ex.Message;

                // Thrown from inside a catch clause, so the sibling catch (Exception) below does
                // not catch it again.
                throw new RegraDeNegocioException(erro);
            }
            catch (Exception ex)
            {
                // Also receives the RegraDeNegocioException from the model checks, which is
                // rethrown with the same message.
                boleto.DadosRequisicaoAPI += "Exception: " + ex.Message;
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Returns the text unchanged when there is no authentication or the key is empty;
        /// string.Replace throws when the value to replace is empty.
        /// </summary>
        private string OcultaChaveTransacao(string texto)
        {
            string chave = configuracao.Autenticacao == null ? null : configuracao.Autenticacao.ChaveTransacao;
            if (string.IsNullOrEmpty(chave) || texto == null)
                return texto;

            return texto.Replace(chave, "***");
        }

        /// <summary>
        /// Makes a new GUID on each call, so every request gets its own correlation id.
        /// configuracao.Autenticacao must be set, and the key goes into the Authorization header
        /// unmasked.
        /// </summary>
        public List<ParameterHeader> MontarParameterHeader()
        {
            var parameterHeaderList = new List<ParameterHeader>();
            var parameterHeader = new ParameterHeader();

            parameterHeader.Name = "Safra-Correlation-ID";
            parameterHeader.Value = Guid.NewGuid().ToString();
            parameterHeaderList.Add(parameterHeader);

            parameterHeader = new ParameterHeader();
            parameterHeader.Name = "Authorization";
            parameterHeader.Value = "Bearer " + configuracao.Autenticacao.ChaveTransacao;
            parameterHeaderList.Add(parameterHeader);

            return parameterHeaderList;
        }

        /// <summary>
        /// The document is built first, so its own AjustaCampos runs before the agency check here.
        /// int.Parse on the account throws for any text that is not a plain integer.
        /// </summary>
        private static Model.Boleto MontaBoleto(Entidades.Boleto boleto)
        {
            var safraBoleto = new Model.Boleto();
            // Zero-pads to five digits, e.g. 42 becomes "00042"; a larger number keeps its extra
            // digits and then fails AjustaCampos.
            safraBoleto.agencia = boleto.NumeroAgencia.ToString("00000");
            safraBoleto.conta = int.Parse(boleto.NumeroContaCorrente);
            safraBoleto.documento = RetornaDocumento(boleto);

            safraBoleto.AjustaCampos();

            return safraBoleto;
        }

        /// <summary>
        /// especie and codigoMoeda are the same fixed values for every boleto, and dates go out as
        /// yyyy-MM-dd. AjustaCampos then trims the numbers and turns zero protest days and
        /// non-positive rebates into null.
        /// </summary>
        private static Documento RetornaDocumento(Entidades.Boleto boleto)
        {
            var documento = new Documento();
            documento.numero = boleto.NossoNumero;
            documento.numeroCliente = boleto.NumeroFinanceiroTitulos;
            documento.especie = "01";
            documento.dataVencimento = boleto.DataVencimento.ToString("yyyy-MM-dd");
            documento.valor = boleto.Valor;
            documento.codigoMoeda = 9;
            documento.quantidadeDiasProtesto = boleto.NumeroDiasProtesto;
            documento.valorAbatimento = boleto.ValorAbatimento;

            documento.desconto = RetornaDesconto(boleto);
            documento.multa = RetornaMultaJuros(boleto);
            documento.pagador = RetornaPagador(boleto);

            documento.AjustaCampos();
            return documento;
        }
        /// <summary>
        /// Returns null, so no discount is sent, when amount and percent are both zero or the type
        /// is not one of the four handled. The two fixed types carry the expiry date; the per-day
        /// types leave data null, so it is omitted. Example: Percentual with 5 sends the enum id,
        /// the date and valor 5.00.
        /// </summary>
        private static Desconto RetornaDesconto(Entidades.Boleto boleto)
        {
            if (boleto.ValorDesconto == 0 && boleto.PorcentagemDesconto == 0)
                return null;

            var desconto = new Desconto();
            string dataDesconto;

            dataDesconto = boleto.DataExpiracaoDesconto.ToString("yyyy-MM-dd");
            desconto.tipoDesconto = EnumHelper.RetornaIdDoEnumerado(boleto.TipoDesconto).ToString();

            switch (boleto.TipoDesconto)
            {
                case TipoDeDesconto.Valorfixo:
                    desconto.data = dataDesconto;
                    desconto.valor = boleto.ValorDesconto;
                    break;
                case TipoDeDesconto.Percentual:
                    desconto.data = dataDesconto;
                    desconto.valor = boleto.PorcentagemDesconto;
                    break;
                case TipoDeDesconto.ValorPorDiaAntecipacao:
                    desconto.valor = boleto.ValorDesconto;
                    break;
                case TipoDeDesconto.PercentualAntecipacaoDiaCorrido:
                    desconto.valor = boleto.PorcentagemDesconto;
                    break;
                default:
                    return null;
            }
            desconto.AjustaCampos();
            return desconto;
        }

        /// <summary>
        /// Both parts share one Multa object. Interest is filled only for the fixed-per-day type,
        /// while the fine is always filled. AjustaCampos then clears non-positive rates and
        /// MinValue dates. Example: a fine of 0 with another interest type leaves both rates null,
        /// so null is returned and nothing is sent.
        /// </summary>
        private static Multa RetornaMultaJuros(Entidades.Boleto boleto)
        {
            var multaJuros = new Multa();

            if (boleto.TipoJurosMora == TipoDeJurosMora.ValorfixoPorDia)
                RetornaJuros(multaJuros, boleto);
            RetornaMulta(multaJuros, boleto);

            multaJuros.AjustaCampos();
            if (multaJuros.taxaMulta == null && multaJuros.taxaJuros == null)
                return null;

            return multaJuros;
        }

        private static void RetornaMulta(Multa multa, Entidades.Boleto boleto)
        {
            multa.taxaMulta = boleto.PorcentagemMulta;
            multa.dataMulta = boleto.DataMulta.ToString("yyyy-MM-dd");
        }

        private static void RetornaJuros(Multa juros, Entidades.Boleto boleto)
        {
            juros.taxaJuros = boleto.PorcentagemJurosMora;
            juros.dataJuros = boleto.DataJurosMora.ToString("yyyy-MM-dd");
        }

        /// <summary>
        /// A blank fantasy name or email becomes null and is omitted. Legal persons send 'J' and
        /// the CNPJ, everyone else 'F' and the CPF. The address needs its own AjustaCampos because
        /// the payer's does not touch it, and uf is copied unchanged.
        /// </summary>
        private static Pagador RetornaPagador(Entidades.Boleto boleto)
        {
            var pagador = new Pagador();
            pagador.description = string.IsNullOrWhiteSpace(boleto.Cliente.NomeFantasia) ? null : boleto.Cliente.NomeFantasia;
            pagador.nome = boleto.Cliente.Nome;
            pagador.tipoPessoa = boleto.Cliente.TipoPessoa == IntermediadorPagamento.Entidades.TipoDePessoa.Juridica ? 'J' : 'F';
            pagador.numeroDocumento = boleto.Cliente.TipoPessoa == IntermediadorPagamento.Entidades.TipoDePessoa.Juridica ? boleto.Cliente.CNPJ : boleto.Cliente.CPF;
            pagador.email = string.IsNullOrWhiteSpace(boleto.Cliente.Email) ? null : boleto.Cliente.Email;

            var endereco = new Endereco();
            endereco.logradouro = boleto.Cliente.Endereco;
            endereco.bairro = boleto.Cliente.Bairro;
            endereco.cidade = boleto.Cliente.Cidade;
            endereco.uf = boleto.Cliente.UF;
            endereco.cep = boleto.Cliente.CEP;
            pagador.endereco = endereco;

            pagador.AjustaCampos();
            endereco.AjustaCampos();

            return pagador;
        }

        /// <summary>
        /// Statuses null, 0 and 503 give the unavailable text and 401 gives the authorization text.
        /// Statuses 400, 422 and 500 parse the body. Any other status returns the raw body, or a
        /// default text when the body is blank. A parse error propagates, and Emitir then falls
        /// back to the raw body.
        /// </summary>
        public static string RetornaMensagemErro(string json, HttpStatusCode? status)
        {
            switch (status)
            {
                case null:
                case 0:
                case HttpStatusCode.ServiceUnavailable:
                    return new BoletoResponseErrorServicoIndisponivel().GeraMensagemErro();
                case HttpStatusCode.BadRequest:
                    return JsonHelper.DeserializeObject<BoletoResponseErrorCampoInvalido>(json).GeraMensagemErro();
                case HttpStatusCode.Unauthorized:
                    return new BoletoResponseErrorSemAutorizacao().GeraMensagemErro();
                case UnprocessableEntity:
                    return JsonHelper.DeserializeObject<BoletoResponseErrorProcessamento>(json).GeraMensagemErro();
                case HttpStatusCode.InternalServerError:
                    return JsonHelper.DeserializeObject<BoletoResponseErrorServidor>(json).GeraMensagemErro();
            }

            return new BoletoResponseErrorIndefinido(json).GeraMensagemErro();
        }
    }
}
