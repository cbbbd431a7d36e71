/*
 * Debits credits through the consume endpoint. BaixarCredito serializes the request once and posts
 * it in a loop. On success it writes the returned ID into the caller's BaixaCredito and the
 * translated message into StatusBaixa. On an unauthorized error it refreshes the token through the
 * helper, rewrites its header's Bearer value and posts again. Other errors go to the helper for
 * translation, and whatever escapes is rethrown as a plain exception.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using Exception = System.Exception;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Metodos
{
    public class BaixaCredito
    {
        Configuracao _configuracao { get; set; }
        /// <summary>
        /// Header instance supplied by the facade. Its Value is overwritten after each refresh, so
        /// later posts in the loop carry the new token.
        /// </summary>
        ParameterHeader _parameterHeader { get; set; }
        BaixaCreditosRoyaltiesRalsarexHelper _baixaCreditosRoyaltiesRalsarexHelper { get; set; }

        public BaixaCredito(Configuracao configuracao, ParameterHeader parameterHeader)
        {
            this._configuracao = configuracao;
            this._parameterHeader = parameterHeader;
            _baixaCreditosRoyaltiesRalsarexHelper = new BaixaCreditosRoyaltiesRalsarexHelper();
        }

        public void BaixarCredito(Entidades.BaixaCredito baixaCredito, StatusBaixa statusBaixa)
        {
            try
            {
                string consumptionRequest = MontaJsonConsumptionRequest(baixaCredito);
                // Counts token failures only; the loop condition allows one more pass after the
                // first refresh.
                var quantidadeTentativas = 0;

                do
                {
                    try
                    {
                        var response = PostBaixaCredito(consumptionRequest);
                        ValidaRespostaAPI(response, baixaCredito, statusBaixa);
                        // Any response that passes validation ends the loop, including one with no
                        // status at all.
                        break;
                    }
                    catch (Exception e)
                    {
                        if (e.Message.ToLower().Contains("unauthorized"))
                        {
                            // asAtualizarToken must run before TrataErro so the token request has
                            // a configuration to update.
                            _baixaCreditosRoyaltiesRalsarexHelper.asAtualizarToken(_configuracao).TrataErro(e.Message);
                            _parameterHeader.Value = "Bearer " + _configuracao.AccessTokenAtualizado;
                            // Only token failures count. The second one ends the call with
                            // its message, so at most two posts are made.
                            quantidadeTentativas++;
                            if (quantidadeTentativas > 1)
                                throw new Exception(e.Message);
                        }
                        else
                            _baixaCreditosRoyaltiesRalsarexHelper.TrataErro(e.Message);
                    }
                } while (quantidadeTentativas <= 1);

            }
            catch (Exception e)
            {
                // Keeps only the message, so callers get a plain Exception even when the helper
                // raised RegraDeNegocioException.
                throw new Exception(e.Message);
            }
        }

        private string MontaJsonConsumptionRequest(Entidades.BaixaCredito baixaCredito)
        {
            try
            {
                ConsumptionRequest consumptionRequest = new ConsumptionRequest();
                consumptionRequest.partnerDocNumber = baixaCredito.CNPJEmpresa;
                consumptionRequest.matrixDocNumber = baixaCredito.CNPJEmpresaMatriz;
                consumptionRequest.growerDocNumber = baixaCredito.DocumentoCliente;
                consumptionRequest.qty = baixaCredito.Quantidade;
                // Technology, company and crop are fixed values; only the documents, quantity and
                // user come from input and configuration.
                consumptionRequest.technology = "INTACTA";
                consumptionRequest.company = "MONSANTO";
                consumptionRequest.crop = "SOJA";
                consumptionRequest.userName = _configuracao.Usuario;

                return JsonHelper.SerializeObject(consumptionRequest);
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        private ConsumptionResponse PostBaixaCredito(string json)
        {
            // Posts to the consume path under URLConsumo with this operation's Authorization
            // header.
            Comunicacao comunicacao = new Comunicacao(_configuracao.URLConsumo, "consume");
            string postResponse = comunicacao.asParameterHeader(_parameterHeader).PostJsonAsync(json);
            return JsonHelper.DeserializeObject<ConsumptionResponse>(postResponse);
        }

        /// <summary>
        /// SUCCESS stores the API result as the debit ID, together with the translated message.
        /// ERROR throws the translated message, and the retry loop then passes it to the helper.
        /// Any other status, or a null response, changes nothing.
        /// </summary>
        private void ValidaRespostaAPI(ConsumptionResponse consumptionResponse, Entidades.BaixaCredito baixaCredito, StatusBaixa statusBaixa)
        {
            if (!string.IsNullOrWhiteSpace(consumptionResponse?.status))
            {
                if (consumptionResponse.status.Equals("SUCCESS", StringComparison.OrdinalIgnoreCase))
                {
                    baixaCredito.IDBaixaCredito = consumptionResponse.result;
                    statusBaixa.Mensagem = _baixaCreditosRoyaltiesRalsarexHelper.TrataMensagem(mensagemErro: consumptionResponse.message);
                }

                if (consumptionResponse.status.Equals("ERROR", StringComparison.OrdinalIgnoreCase))
                    throw new Exception(_baixaCreditosRoyaltiesRalsarexHelper.TrataMensagem(mensagemErro: consumptionResponse.message));
            }
        }
    }
}
