/*
 * Decides whether a failed Mercos request is retried. Callers clear RepetirOperacao, make the
 * request and pass any exception in. A 429 response sets RepetirOperacao after waiting the time
 * the server asked for; any other error is rethrown. One instance allows three retries, so the
 * fourth 429 raises an exception whose message is Erro JSON that MercosHelper.TratarErro can read.
 */
using Jalritor.Util.API;
using Evvavex.Serialization.Json;
using Newtonsoft.Json;
using System;
using System.Net;
using Model = Jalritor.Integracoes.ECommerces.Mercos.Model;
using System.Threading.Tasks;

namespace Jalritor.Integracoes.ECommerces.Mercos.Metodos
{
    internal class MercosThrottling
    {
        private int _quantidadeTentativas;
        private bool _repetirOperacao;

        public MercosThrottling()
        {
            _quantidadeTentativas = 3;
            _repetirOperacao = false;
        }

        public bool RepetirOperacao
        {
            get => _repetirOperacao;
            set => _repetirOperacao = value;
        }

        internal void TratarThrottling(WebException webException)
        {
            int httpStatusCode = 0;
            // The status code is only available for protocol errors that carry an HTTP response.
            // Otherwise it stays 0 and the exception is rethrown.
            if (webException.Status == WebExceptionStatus.ProtocolError)
            {
                if (webException.Response is HttpWebResponse response) httpStatusCode = (int)response.StatusCode; 
            }

            var exception = MercosHelper.TratarWebException(webException);
            if (httpStatusCode != 429)
            {
                throw webException;
            }
            TratarThrottling(exception);
        }

        internal void TratarThrottling(Exception exception)
        {
            // For other exception types, a StatusCode property, if there is one, is read by
            // reflection and compared by its text.
            var httpStatusCode = (exception.GetType().GetProperty("StatusCode")?.GetValue(exception) ?? "").ToString();
            if (httpStatusCode != "429")
            {
                throw exception;
            }
            TratarThrottling(exception.Message);
        }

        private void TratarThrottling(string exception)
        {
            if (_quantidadeTentativas <= 0)
            {
                var erro = JsonHelper.SerializeObject(new Model.Erro { mensagem = "Quantidade limite de tentativas atingida. Muitas requisições foram executadas, tente novamente mais tarde." }, NullValueHandling.Ignore);
                throw new Exception(erro);
            }
            _quantidadeTentativas--;

            var throttling = new Model.Throttling();
            try
            {
                throttling = JsonHelper.DeserializeObject<Model.Throttling>(exception);
            }
            catch
            {
                //ignore
            }

            // Example: a tempo_ate_permitir_novamente of 5 blocks the thread for 5000 ms. A body
            // that doesn't parse, or gives 0, retries at once.
            if (throttling != null && throttling.tempo_ate_permitir_novamente > 0) Task.Delay(throttling.tempo_ate_permitir_novamente * 1000).Wait();
            _repetirOperacao = true;
        }
    }
}
