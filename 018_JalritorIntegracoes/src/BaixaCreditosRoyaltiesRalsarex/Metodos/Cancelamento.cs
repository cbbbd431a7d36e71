/*
 * Cancels an earlier debit by ID and date. Cancelar builds the request, then posts it in a loop
 * that refreshes the token on unauthorized errors. ValidaRespostaAPI turns each reply into a
 * status or an exception. Unlike the debit, no exception leaves Cancelar: the outer catch writes
 * the failure into the caller's StatusBaixa.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using Exception = System.Exception;
using Entidades = Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Metodos
{
    public class Cancelamento
    {
        Entidades.Configuracao _configuracao { get; set; }
        BaixaCreditosRoyaltiesRalsarexHelper _baixaCreditosRoyaltiesRalsarexHelper { get; set; }
        /// <summary>
        /// The header instance the facade created; a refreshed token overwrites its Value.
        /// </summary>
        ParameterHeader _parameterHeader;

        public Cancelamento(Entidades.Configuracao configuracao, ParameterHeader parameterHeader)
        {
            this._configuracao = configuracao;
            this._parameterHeader = parameterHeader;
            _baixaCreditosRoyaltiesRalsarexHelper = new BaixaCreditosRoyaltiesRalsarexHelper();
        }

        public void Cancelar(Entidades.Cancelamento cancelamento, Entidades.StatusBaixa statusBaixa)
        {
            try
            {
                // Built before the loop, so a missing ID fails without any request and ends up in
                // MensagemErro.
                string cancelationRequest = MontaJsonCancelationRequest(cancelamento);
                var quantidadeTentativas = 0;
                do
                {
                    try
                    {
                        var response = PostCancelamentoBaixa(cancelationRequest);
                        ValidaRespostaAPI(response, statusBaixa);
                        break;
                    }
                    catch (Exception e)
                    {
                        // Same token refresh as the debit. Here the sixth refused token ends the call
                        // with its error.
                        if (e.Message.ToLower().Contains("unauthorized"))
                        {
                            _baixaCreditosRoyaltiesRalsarexHelper.asAtualizarToken(_configuracao).TrataErro(e.Message);
                            _parameterHeader.Value = "Bearer " + _configuracao.AccessTokenAtualizado;
                            quantidadeTentativas++;
                            if (quantidadeTentativas > 5)
                                throw;
                        }
                        else
                            _baixaCreditosRoyaltiesRalsarexHelper.TrataErro(e.Message);
                    }
                }
                while (quantidadeTentativas <= 5);
            }
            catch (Exception e)
            {
                // A message exactly equal to the raw not-found code is kept as an informational
                // message. Any other failure, including the translated form of that code, is
                // recorded as an error.
                if (e.Message.Equals("pod.b2b.credit.consumption.not.found.with.this.criteria"))
                    statusBaixa.Mensagem = e.Message;
                else
                    statusBaixa.MensagemErro = e.Message;
            }
        }

        private CancelationResponse PostCancelamentoBaixa(string json)
        {
            Comunicacao comunicacao = new Comunicacao(_configuracao.URLConsumo, "cancelation");
            string postResponse = comunicacao.asParameterHeader(_parameterHeader).PostJsonAsync(json);
            return JsonHelper.DeserializeObject<CancelationResponse>(postResponse);
        }

        /// <summary>
        /// Mensagem is set from the reply first, so it keeps the API text even when an exception
        /// follows.
        /// </summary>
        private void ValidaRespostaAPI(CancelationResponse cancelationResponse, Entidades.StatusBaixa statusBaixa)
        {
            statusBaixa.Mensagem = cancelationResponse.message;
            // SUCCESS only marks the cancellation as in progress; the Cancelado state comes from
            // VerificaStatus mapping CANCELLED.
            if (cancelationResponse.status.Equals("SUCCESS", StringComparison.OrdinalIgnoreCase))
                statusBaixa.Status = Status.ProcessandoCancelamento;

            // FAILED throws only when the result carries an error, and then with that error's raw
            // message. Without one, FAILED ends the loop the same way a success does.
            if (cancelationResponse.status.Equals("FAILED", StringComparison.OrdinalIgnoreCase) && cancelationResponse.result?.error != null)
                throw new Exception(cancelationResponse.result.error.message);

            if (cancelationResponse.status.Equals("ERROR", StringComparison.OrdinalIgnoreCase))
                throw new Exception(cancelationResponse.message);
        }

        private string MontaJsonCancelationRequest(Entidades.Cancelamento cancelamento)
        {
            CancelationRequest cancelationRequest = new CancelationRequest();
            cancelationRequest.consumptionId = cancelamento.IDBaixaCredito;
            // The date goes out formatted as yyyy-MM-dd.
            cancelationRequest.creation_date = ConversorHelper.Date(cancelamento.Date).ToString("yyyy-MM-dd");

            if (string.IsNullOrWhiteSpace(cancelationRequest.consumptionId))
                throw new Exception("ID Não informado para realizar a cancelamento");

            return JsonHelper.SerializeObject(cancelationRequest);
        }
    }
}
