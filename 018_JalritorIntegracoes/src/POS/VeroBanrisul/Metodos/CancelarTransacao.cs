/*
 * Cancels a Vero/Banrisul terminal transaction. It posts a JSON body holding the PDV token and the
 * transaction token to the cancel endpoint under a fixed base URL, then returns the raw response
 * text.
 */
using Jalritor.Integracoes.POS.Entidades;
using Jalritor.Integracoes.POS.VeroBanrisul.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Serialization.Json;
using System;

namespace Jalritor.Integracoes.POS.VeroBanrisul.Metodos
{
    public class CancelarTransacao
    {
        private ParametrosSolicitarPagamento _parametros;
        private readonly string _baseUrl = "https://pdv.verostore.com.br:443/";

        public CancelarTransacao(ParametrosSolicitarPagamento parametros)
        {
            _parametros = parametros;
        }

        public string Cancelar()
        {
            try
            {
                return new Comunicacao(_baseUrl, "apiTransactionCancel.php", "").PostJsonAsync(MontaJson(), null);
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a business-rule exception carrying only the message
                // text. The original exception type and stack trace are not carried along.
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Builds the cancel body from the shared parameters, so TransactionToken has to be set on
        /// them before Cancelar runs.
        /// </summary>
        private string MontaJson()
        {
            ApiTransactionCancelRequest oApiTransactionCancelRequest = new ApiTransactionCancelRequest()
            {
                pdvToken = _parametros.PDVToken,
                transactionToken = _parametros.TransactionToken
            };

            return JsonHelper.SerializeObject(oApiTransactionCancelRequest);
        }
    }
}
