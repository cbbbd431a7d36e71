/*
 * Turns error response bodies into display messages; each method returns its input unchanged when
 * deserialization or reading the result throws.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Bancos.Bradesco.Model;

namespace Jalritor.Integracoes.Bancos.Bradesco
{
    public class ErrosHelper
    {
        /// <summary>
        /// Appends the value of the details entry at index 1 only when there are at least two
        /// entries; the entry at index 0 is never used.
        /// </summary>
        public static string AjustaMensagemErro(string json)
        {
            ErroResponse erros;
            string msgErro = string.Empty;
            try
            {
                erros = JsonHelper.DeserializeObject<ErroResponse>(json);
                msgErro = erros.message;
                if (erros.details != null && erros.details.Count > 1)
                    msgErro = msgErro + " " + erros.details[1].value;
            }
            catch
            {
                msgErro = json;
            }

            return msgErro;
        }

        /// <summary>
        /// Joins codigo, a " - " separator only when codigo is non-empty, mensagem and details with
        /// spaces. Gerar passes exception messages here, so plain-text messages come back as they
        /// were.
        /// </summary>
        public static string AjustaMensagemErroBoleto(string json)
        {
            ErroResponseBoleto erro;
            string msgErro = string.Empty;
            try
            {
                erro = JsonHelper.DeserializeObject<ErroResponseBoleto>(json);
                msgErro =
                    erro.codigo + (!string.IsNullOrEmpty(erro.codigo) ? " - " : string.Empty) +
                    " " + erro.mensagem +
                    " " + erro.details;
            }
            catch
            {
                msgErro = json;
            }

            return msgErro;
        }
    }
}
