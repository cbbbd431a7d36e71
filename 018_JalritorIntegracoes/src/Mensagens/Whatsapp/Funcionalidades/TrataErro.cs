using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Mensagens.Whatsapp.Error;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades
{
    /// <summary>
    /// Turns a failed call to the platform into RegraDeNegocioException. The message it gets is the
    /// error body the platform answered ({"error":{"message","code","error_subcode",...}}); the
    /// text shown is the described code and sub-code, else the platform's own text. Always throws.
    /// </summary>
    internal static class TrataErro
    {
        public static void GerarException(string mensagem)
        {
            Model.Error erro = null;
            try
            {
                erro = JsonHelper.DeserializeObject<Model.Error>(mensagem);
            }
            catch
            {
                // Not JSON (no answer from the platform): the text goes on as it stands.
            }

            if (erro?.error == null)
                throw new RegraDeNegocioException(mensagem);

            string descricao = WhatsappErroHelper.RetornaDescricaoErro(erro.error.code, erro.error.error_subcode);
            if (string.IsNullOrWhiteSpace(descricao))
                descricao = string.IsNullOrWhiteSpace(erro.error.error_user_msg) ? erro.error.message : erro.error.error_user_msg;

            throw new RegraDeNegocioException(descricao);
        }
    }
}
