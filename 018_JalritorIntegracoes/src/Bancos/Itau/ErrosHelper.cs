/*
 * Turns an Itaú error body into readable lines. When the text parses as an ErroResponse, it writes
 * the code, both message fields and one line per field error, each only when present. If parsing
 * or reading throws, for example on a null result, it returns the original text followed by a
 * newline.
 */
using System.Text;

namespace Jalritor.Integracoes.Bancos.Itau
{
    class ErrosHelper
    {

        public static string AjustaMensagemErro(string json)
        {
            StringBuilder retorno = new StringBuilder();
            retorno.Clear();
            try
            {
                Model.ErroResponse erroResponse = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<Model.ErroResponse>(json);
                if (!string.IsNullOrWhiteSpace(erroResponse.codigo))
                    retorno.AppendLine("Cod: " + erroResponse.codigo);

                if (!string.IsNullOrWhiteSpace(erroResponse.mensagem))
                    retorno.AppendLine(erroResponse.mensagem);

                if (!string.IsNullOrWhiteSpace(erroResponse.message))
                    retorno.AppendLine(erroResponse.message);

                // Each field error becomes a line of the form "Campo: field Mensagem: message:
                // value".
                if (erroResponse.campos?.Count > 0)
                    erroResponse.campos.ForEach(x => retorno.AppendLine("Campo: " + x.campo + " Mensagem: " + x.mensagem + ": " + x.valor));
            }
            catch
            {
                retorno.AppendLine(json);
            }

            return retorno.ToString();
        }
    }
}
