/*
 * Turns a Santander error body into plain text with one line per message. Each non-blank top-level
 * field (message, httpStatus, _message, _details) is added in that order, then each nested error
 * message. If anything in that block throws, such as text that is not JSON, the raw input is
 * returned with a line break.
 */
using Evvavex.Serialization.Json;
using System.Text;

namespace Jalritor.Integracoes.Bancos.Santander
{
    class ErrosHelper
    {
        public static string AjustaMensagemErro(string json)
        {
            StringBuilder retorno = new StringBuilder();
            retorno.Clear();

            try
            {
                var erroResponse = JsonHelper.DeserializeObject<Model.ErroResponse>(json);

                if (!string.IsNullOrWhiteSpace(erroResponse.message))
                    retorno.AppendLine(erroResponse.message);

                if (!string.IsNullOrWhiteSpace(erroResponse.httpStatus))
                    retorno.AppendLine(erroResponse.httpStatus);

                if (!string.IsNullOrWhiteSpace(erroResponse._message))
                    retorno.AppendLine(erroResponse._message);

                if (!string.IsNullOrWhiteSpace(erroResponse._details))
                    retorno.AppendLine(erroResponse._details);

                // The null-conditional check skips a missing _errors list without throwing.
                if (erroResponse._errors?.Count > 0)
                    erroResponse._errors.ForEach(x => retorno.AppendLine(x._message));
            }
            catch
            {
                // Also catches a null result from deserialization, because reading its fields
                // throws.
                retorno.AppendLine(json);
            }

            return retorno.ToString();
        }
    }
}
