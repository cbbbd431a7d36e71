/*
 * Talks to Asaas through Comunicacao, with JSON bodies and the API key in a header. Gerar finds or
 * registers the payer, posts the payment, then reads its identification field for the digitable
 * line, the barcode and nossoNumero. Each step's request and response is appended to
 * DadosRequisicaoAPI. Request failures become business errors through RetornaMensagemErro.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.Bancos.Asaas.Boleto.Model;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.Bancos.Asaas.Boleto
{
    /// <summary>
    /// Issues, deletes and lists Asaas slips (payments with billingType BOLETO) at URLAPIBoletos.
    /// The API key (TokenBasic) goes in the access_token header. The payer is looked up by CPF/CNPJ
    /// and registered first when Asaas does not know it.
    /// </summary>
    internal sealed class Boleto
    {
        private readonly Configuracao _configuracao;

        internal Boleto(Configuracao configuracao) => _configuracao = configuracao;

        internal Entidades.Boleto Gerar(Entidades.Boleto boleto)
        {
            // Cleared first, so the log holds only this attempt; every later step appends to it,
            // error branches included.
            boleto.DadosRequisicaoAPI = string.Empty;
            try
            {
                // A payer lookup or registration failure here also lands in the catches below,
                // before any payment is posted.
                string cliente = PegaCliente(boleto.Cliente);

                var pagamento = new Dictionary<string, object>();
                pagamento.Add("customer", cliente);
                pagamento.Add("billingType", "BOLETO");
                pagamento.Add("value", boleto.Valor);
                pagamento.Add("dueDate", boleto.DataVencimento.ToString("yyyy-MM-dd"));
                pagamento.Add("description", boleto.MensagemBloquetoOcorrencia);
                pagamento.Add("externalReference", boleto.NumeroFinanceiroTitulos);
                // Either amount enables the block, but TipoDesconto decides which amount and type
                // are sent.
                if (boleto.ValorDesconto > 0 || boleto.PorcentagemDesconto > 0)
                    pagamento.Add("discount", new Discount
                    {
                        value = boleto.TipoDesconto == TipoDeDesconto.Percentual ? boleto.PorcentagemDesconto : boleto.ValorDesconto,
                        type = boleto.TipoDesconto == TipoDeDesconto.Percentual ? "PERCENTAGE" : "FIXED",
                        dueDateLimitDays = boleto.DataExpiracaoDesconto == DateTime.MinValue ? 0 : Math.Max(0, (boleto.DataVencimento.Date - boleto.DataExpiracaoDesconto.Date).Days)
                    });
                if (boleto.PorcentagemJurosMora > 0)
                    pagamento.Add("interest", new Interest { value = boleto.PorcentagemJurosMora });
                if (boleto.PorcentagemMulta > 0 || boleto.ValorMulta > 0)
                    pagamento.Add("fine", new Fine
                    {
                        value = boleto.TipoMulta == TipoDeMulta.Percentual ? boleto.PorcentagemMulta : boleto.ValorMulta,
                        type = boleto.TipoMulta == TipoDeMulta.Percentual ? "PERCENTAGE" : "FIXED"
                    });

                string json = JsonHelper.SerializeObject(pagamento);
                boleto.DadosRequisicaoAPI += "Request: " + json + Environment.NewLine;
                string resposta = Conexao("/payments").PostJsonAsync(json);
                boleto.DadosRequisicaoAPI += "Response: " + resposta + Environment.NewLine;

                // The payment id is needed for the next call and for later deletion through
                // IDBoletoAPI.
                boleto.IDBoletoAPI = ConversorHelper.String(JObject.Parse(resposta)["id"]);

                // A second GET fetches the digitable line, barcode and nossoNumero, which the
                // creation answer is not read for.
                var detalhes = JsonHelper.DeserializeObject<DetalhesBoletoResponse>(Conexao("/payments/" + boleto.IDBoletoAPI + "/identificationField").GetAsync());
                boleto.LinhaDigitavel = detalhes.identificationField;
                boleto.CodigoBarras = detalhes.barCode;
                boleto.NossoNumero = detalhes.nossoNumero;

                return boleto;
            }
            catch (RequestException re)
            {
                string mensagem = RetornaMensagemErro(re);
                boleto.DadosRequisicaoAPI += "Mensagem Erro: " + mensagem + Environment.NewLine + "RequestException: " + re.Message;
                // Thrown from a sibling catch, so it is not wrapped again by the generic catch
                // below.
                throw new RegraDeNegocioException(mensagem);
            }
            catch (Exception e)
            {
                boleto.DadosRequisicaoAPI += "Exception: " + e.Message;
                // Any other failure, including a JSON parse error, keeps the original as inner
                // exception.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        /// <summary>
        /// Deletes the payment named by IDBoletoAPI. Returns an empty string once Asaas confirms the
        /// deletion.
        /// </summary>
        internal string Cancelar(BoletoCancelamento boletoCancelamento)
        {
            try
            {
                // Only RequestException is translated; other failures, such as a malformed answer,
                // leave unchanged.
                var resposta = JsonHelper.DeserializeObject<DeletaBoletoResponse>(Conexao("/payments/" + boletoCancelamento.IDBoletoAPI).DeleteAsync());
                return resposta.deleted ? string.Empty : "O boleto " + boletoCancelamento.NossoNumero + " não foi excluído no Asaas.";
            }
            catch (RequestException re)
            {
                throw new RegraDeNegocioException(RetornaMensagemErro(re));
            }
        }

        /// <summary>
        /// Lists the slips page by page while hasMore is set. The filters go to Asaas as query
        /// parameters as they are; a slip counts as settled once Asaas marks it received or
        /// confirmed, and the fee is the value less the net value.
        /// </summary>
        internal List<ConsultarBoletoResponse> Consultar(Dictionary<string, object> filtros)
        {
            var retorno = new List<ConsultarBoletoResponse>();
            // The filters are copied, so the caller's dictionary is never changed, while
            // billingType, limit and offset overwrite any caller value under the same keys.
            var parametros = new Dictionary<string, object>(filtros ?? new Dictionary<string, object>());
            parametros["billingType"] = "BOLETO";
            parametros["limit"] = 100;
            int offset = 0;
            try
            {
                ConsultaBoletoResponse pagina;
                do
                {
                    parametros["offset"] = offset;
                    // A null Data page adds nothing but still honours hasMore.
                    pagina = JsonHelper.DeserializeObject<ConsultaBoletoResponse>(Conexao("/payments").GetAsync(parametros));
                    foreach (var item in pagina.Data ?? new List<BoletoConsulta>())
                    {
                        retorno.Add(new ConsultarBoletoResponse
                        {
                            Cliente = item.customer,
                            NossoNumero = item.nossoNumero,
                            Valor = item.value,
                            ValorAtual = item.value,
                            Tarifa = item.value - item.netValue,
                            Liquidacao = item.status == "RECEIVED" || item.status == "CONFIRMED" || item.status == "RECEIVED_IN_CASH",
                            DataPagamento = item.paymentDate,
                            DataPagamentoBoleto = item.clientPaymentDate,
                            DataTarifa = item.paymentDate,
                            DataVencimento = item.originalDueDate,
                            TipoRetorno = item.status
                        });
                    }
                    // Advances by the page size set in limit, so requests use offsets 0, 100, 200
                    // and so on.
                    offset += 100;
                }
                while (pagina.hasMore);
            }
            catch (RequestException re)
            {
                throw new RegraDeNegocioException(RetornaMensagemErro(re));
            }
            return retorno;
        }

        /// <summary>
        /// Returns the Asaas id of the payer with this CPF/CNPJ, registering the payer when none
        /// exists.
        /// </summary>
        private string PegaCliente(Entidades.Cliente cliente)
        {
            // CPF wins unless blank, then CNPJ; only digits are sent, so punctuation in either
            // form finds the same payer.
            string documento = TextoHelper.SomenteNumeros(string.IsNullOrWhiteSpace(cliente.CPF) ? cliente.CNPJ : cliente.CPF);
            var parametros = new Dictionary<string, object> { { "cpfCnpj", documento } };
            var encontrados = JsonHelper.DeserializeObject<ClienteResponse>(Conexao("/customers").GetAsync(parametros));
            if (encontrados.data != null && encontrados.data.Any())
                return encontrados.data.First().id;

            var novo = new Model.Cliente
            {
                name = cliente.Nome,
                cpfCnpj = documento,
                email = cliente.Email,
                mobilePhone = TextoHelper.SomenteNumeros(cliente.Telefone),
                address = cliente.Endereco,
                addressNumber = ConversorHelper.String(cliente.EnderecoNumero),
                complement = cliente.EnderecoComplemento,
                province = cliente.Bairro,
                postalCode = TextoHelper.SomenteNumeros(cliente.CEP),
                externalReference = ConversorHelper.String(cliente.Cod)
            };
            // The id of the payer just registered is read from the creation answer.
            return JsonHelper.DeserializeObject<Model.Cliente>(Conexao("/customers").PostJsonAsync(JsonHelper.SerializeObject(novo))).id;
        }

        private Comunicacao Conexao(string api)
        {
            // This sets the process-wide protocol on every connection, which affects every other
            // HTTP client in the application.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            return new Comunicacao(_configuracao.URLAPIBoletos, api, "")
                .asMediaType("application/json")
                .asParameterHeader(new ParameterHeader { Name = "access_token", Value = _configuracao.TokenBasic });
        }

        private static string RetornaMensagemErro(RequestException re)
        {
            switch (re.StatusCode)
            {
                case HttpStatusCode.Unauthorized:
                    return new BoletoResponseErrorSemAutorizacao().GeraMensagemErro();
                case HttpStatusCode.BadRequest:
                    // Only the bad request case adds the service's own text after the fixed
                    // message.
                    return new BoletoResponseErrorRequisicaoInvalida().GeraMensagemErro() + " " + re.Message;
                default:
                    return new BoletoResponseErrorIndefinido(re.Message).GeraMensagemErro();
            }
        }
    }
}
