/*
 * Turns AnotaAi failure text into a RegraDeNegocioException with a readable message, and every
 * TrataErro overload ends by throwing. A request error is first read as an ErroResponse JSON body.
 * The text taken from it then goes through the string overload, which looks for a
 * token-authentication failure before trying JSON again.
 */
using Evvavex.Serialization.Json;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaAi.Metodos
{
    class AnotaAiHelper
    {
        public static void TrataErro(RegraDeNegocioException exception)
        {
            TrataErro(exception.Message);
        }

        public static void TrataErro(RequestException exception)
        {
            Model.ErroResponse response = new Model.ErroResponse();
            try
            {
                response = JsonHelper.DeserializeObject<Model.ErroResponse>(exception.Message);
            }
            catch
            {
                // This throws, so a body that is not JSON never reaches the null check below.
                TrataErro(exception.Message);
            }

            if (response == null || response.message == null)
                throw new RegraDeNegocioException(exception.Message);

            TrataErro(response.message);
        }

        public static void TrataErro(string exception)
        {
            // The text is matched case-insensitively anywhere in the message. The check runs
            // before parsing, so it wins over any JSON message.
            if (exception.ToLower().Contains("failed to authenticate token"))
                throw new RegraDeNegocioException("Erro ao executar a consulta de pedidos. Falha ao autenticar o token/chave de acesso.");

            Model.ErroResponse response;
            try
            {
                response = JsonHelper.DeserializeObject<Model.ErroResponse>(exception);
            }
            catch
            {
                throw new RegraDeNegocioException(exception);
            }

            throw new RegraDeNegocioException(response.message);
        }
    }
}
