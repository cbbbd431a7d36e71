/*
 * Polls the status endpoint for one debit and copies the result into the caller's StatusBaixa.
 * VerificarStatus sends GET status/{id} and lets ValidaRespostaAPI map the reply. It repeats until
 * the status is final (ConfirmadoRegistro or Cancelado) or the attempts run out, sleeping three
 * seconds between passes. Unauthorized errors refresh the shared token and retry. Any exception
 * that escapes the loop ends up in MensagemErro rather than propagating.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Exception = System.Exception;
using Entidades = Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Metodos
{
    public class VerificaStatus
    {
        Entidades.Configuracao _configuracao { get; set; }
        ParameterHeader _parameterHeader { get; set; }

        BaixaCreditosRoyaltiesRalsarexHelper _baixaCreditosRoyaltiesRalsarexHelper { get; set; }

        public VerificaStatus(Entidades.Configuracao configuracao, ParameterHeader parameterHeader)
        {
            this._configuracao = configuracao;
            this._parameterHeader = parameterHeader;
            _baixaCreditosRoyaltiesRalsarexHelper = new BaixaCreditosRoyaltiesRalsarexHelper();
        }

        /// <summary>
        /// Only successful passes use up an attempt; a pass that throws repeats. With the default
        /// of 2 and PROCESSING twice, it sleeps after each pass and returns with
        /// ProcessandoRegistro. If the first reply is REGISTERED, it returns at once without
        /// sleeping.
        /// </summary>
        public void VerificarStatus(string id, Entidades.StatusBaixa statusBaixa, int quantidadeTentativas = 2)
        {
            try
            {
                StatusResponse statusResponse = null;
                bool erroProcessamento = false;
                do
                {
                    try
                    {
                        statusResponse = GetVerificaStatusBaixa(id);
                        // The count passed is the value before this pass decrements it, so
                        // ValidaRespostaAPI sees 1 on the last planned pass.
                        ValidaRespostaAPI(quantidadeTentativas, statusResponse, statusBaixa);

                        // erroProcessamento still reflects the previous pass here, so a pass that
                        // follows a failure always waits. The wait also happens after the last
                        // pass whenever the status is not final.
                        if (erroProcessamento || (statusBaixa.Status != Status.ConfirmadoRegistro && statusBaixa.Status != Status.Cancelado))
                            Thread.Sleep(3000);

                        quantidadeTentativas -= 1;
                        erroProcessamento = false;
                    }
                    catch (Exception e)
                    {
                        if (e.Message.ToLower().Contains("unauthorized"))
                        {
                            _baixaCreditosRoyaltiesRalsarexHelper.asAtualizarToken(_configuracao).TrataErro(e.Message);
                            _parameterHeader.Value = "Bearer " + _configuracao.AccessTokenAtualizado;
                        }
                        else
                            _baixaCreditosRoyaltiesRalsarexHelper.TrataErro(e.Message);

                        // Set after every handled error so the loop runs again while attempts
                        // remain, whatever the status.
                        erroProcessamento = true;
                    }
                } while (quantidadeTentativas > 0 && (erroProcessamento ||
                        (statusBaixa.Status != Status.ConfirmadoRegistro && statusBaixa.Status != Status.Cancelado))
                );
            }
            catch (Exception e)
            {
                statusBaixa.MensagemErro = e.Message;
            }
        }

        private StatusResponse GetVerificaStatusBaixa(string id)
        {
            // A blank ID throws before any request is made.
            if (string.IsNullOrWhiteSpace(id))
                throw new Exception("ID Não informado para realizar a verificação");

            return JsonHelper.DeserializeObject<StatusResponse>(
                new Comunicacao(_configuracao.URLConsumo, "status/" + id).asParameterHeader(_parameterHeader).asParameterHeader(_parameterHeader).GetAsync()
            );
        }

        /// <summary>
        /// Reads only the first result entry. SUCCESS with no entries sets NaoRegistrado, which is
        /// not final, so polling continues.
        /// </summary>
        private void ValidaRespostaAPI(int quantidadeTentativas, StatusResponse statusResponse, Entidades.StatusBaixa statusBaixa)
        {
            if (statusResponse.status.Equals("SUCCESS", StringComparison.OrdinalIgnoreCase))
            {
                if (statusResponse.result == null || statusResponse.result.Count == 0)
                    statusBaixa.Status = Status.NaoRegistrado;
                else
                {
                    // Codes accepted for copying into StatusBaixa; a code outside the list leaves
                    // StatusBaixa unchanged. VALIDATION_ERROR is accepted but maps to
                    // NaoRegistrado.
                    var listaStatus = new List<string> { "PROCESSING", "REGISTERED", "PROCESSING", "REGISTERED", "PROCESSING_CANCEL", "CANCELLED", "REJECTED", "VALIDATION_ERROR" };
                    if (listaStatus.Any(status => status.Equals(statusResponse.result[0].status, StringComparison.OrdinalIgnoreCase)))
                    {
                        statusBaixa.Mensagem = _baixaCreditosRoyaltiesRalsarexHelper.TrataMensagem(mensagemErro: statusResponse.message);
                        statusBaixa.Status = _baixaCreditosRoyaltiesRalsarexHelper.RetornaStatusBaixa(statusResponse.result[0].status.ToUpper());
                        statusBaixa.DataCriacao = statusResponse.result[0].creation_date;

                        // Quantity is recorded only for REGISTERED entries.
                        if (statusResponse.result[0].status.Equals("REGISTERED", StringComparison.OrdinalIgnoreCase))
                            statusBaixa.Quantidade = ConversorHelper.Int(statusResponse.result[0].quantity);
                    }

                    // Entry errors overwrite Mensagem with a prefixed translation of the first
                    // error, then the whole response is thrown as JSON. That JSON shares its
                    // result and message fields with Model.Exception, so the helper in the catch
                    // can read it and join every error message.
                    if (statusResponse?.result[0]?.errors?.Count > 0)
                    {
                        statusBaixa.Mensagem = "Erro ao efetuar a baixa: " + _baixaCreditosRoyaltiesRalsarexHelper.TrataMensagem(mensagemErro: statusResponse.result[0]?.errors[0].message);
                        throw new Exception(JsonHelper.SerializeObject(statusResponse));
                    }
                }
            }

            // ERROR throws only on the last planned pass (count 1); on earlier passes it is
            // ignored and polling goes on.
            if (statusResponse.status.Equals("ERROR", StringComparison.OrdinalIgnoreCase) && quantidadeTentativas == 1)
                throw new Exception(_baixaCreditosRoyaltiesRalsarexHelper.TrataMensagem(mensagemErro: statusResponse.message));
        }
    }
}
