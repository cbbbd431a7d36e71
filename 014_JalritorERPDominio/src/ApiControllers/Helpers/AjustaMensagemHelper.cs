/*
 * Turns an error text into one pipe-separated string. Each `<li>...</li>` item found becomes an
 * entry; if there are none, the whole text is kept as the only entry.
 */
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace Jalritor.ERP.Dominio.ApiControllers.Helpers
{
    public class AjustaMensagemHelper
    {
        public static string AjustaMensagemBadRequest(string mensagem)
        {
            List<string> errorMessages = new List<string>();

            // The match is lazy per item and case-insensitive, and '.' does not cross newlines, so
            // an item spanning lines is not captured. Example: "<ul><li>A</li><li>B</li></ul>"
            // gives "A|B".
            MatchCollection matches = Regex.Matches(mensagem, @"<li>(.*?)</li>", RegexOptions.IgnoreCase);
            foreach (Match match in matches)
            {
                if (match.Success)
                {
                    errorMessages.Add(match.Groups[1].Value);
                }
            }

            if (errorMessages.Count == 0)
                errorMessages.Add(mensagem);


            return AjustaMensagemHelper.FormataListaErros(errorMessages);
        }

        public static string FormataListaErros(List<string> messages)
        {
            // A null or empty list yields an empty string, not null.
            if (messages == null || messages.Count == 0)
            {
                return string.Empty;
            }

            return string.Join("|", messages);
        }
    }
}
