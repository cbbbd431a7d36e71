using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Bancos.Pix.Model;
using System.Text;

namespace Jalritor.Integracoes.Bancos.Pix
{
    /// <summary>
    /// Reads the error body of a bank's Pix or token API into one message. Token errors give
    /// "description - error"; problem details give the title, the detail and one line per
    /// violation ("property: reason"). Text that is not such a body is returned as it came.
    /// </summary>
    public class ErrosHelper
    {
        public static string DesserializarErro(string json)
        {
            ErroResponse erro;
            try
            {
                erro = JsonHelper.DeserializeObject<ErroResponse>(json);
            }
            catch
            {
                return json;
            }

            if (erro == null)
                return json;

            StringBuilder mensagem = new StringBuilder();
            if (!string.IsNullOrEmpty(erro.error) || !string.IsNullOrEmpty(erro.error_description))
            {
                mensagem.Append(erro.error_description);
                if (!string.IsNullOrEmpty(erro.error_description) && !string.IsNullOrEmpty(erro.error))
                    mensagem.Append(" - ");
                mensagem.Append(erro.error);
            }
            else
            {
                if (!string.IsNullOrEmpty(erro.title))
                    mensagem.AppendLine(erro.title);
                if (!string.IsNullOrEmpty(erro.detail))
                    mensagem.AppendLine(erro.detail);
                if (erro.violacoes != null)
                    foreach (Violacoes violacao in erro.violacoes)
                        mensagem.AppendLine(violacao.propriedade + ": " + violacao.razao);
            }

            string texto = mensagem.ToString().Trim();
            return string.IsNullOrEmpty(texto) ? json : texto;
        }
    }
}
