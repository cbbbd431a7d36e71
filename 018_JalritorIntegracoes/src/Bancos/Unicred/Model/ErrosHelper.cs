/*
 * Turns error JSON into text: the top-level message and a space, then the first body entry's
 * message. Any failure, including a missing body list, returns the raw input unchanged.
 */
using Evvavex.Serialization.Json;

namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    internal class ErrosHelper
    {
        public static string AjustaMensagemErro(string json)
        {
            string mensagem = string.Empty;
            try
            {
                var erro = JsonHelper.DeserializeObject<ErroResponse>(json);
                if (erro.message != null)
                    mensagem = erro.message + " ";
                if (erro.body.Count > 0)
                    mensagem += erro.body[0].message;
            }
            catch
            {
                mensagem = json;
            }
            return mensagem;
        }
    }
}
