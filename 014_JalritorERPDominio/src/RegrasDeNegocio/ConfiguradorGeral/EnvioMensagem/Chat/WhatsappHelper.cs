/*
 * Translates the uppercase status, media, header and category strings used for WhatsApp message
 * templates into the Util enums. It also converts message bodies between local HTML markup and
 * WhatsApp's asterisk and underscore formatting. Each mapping method is an independent switch with
 * a fallback value, so unknown or null input never throws.
 */
using System.Text.RegularExpressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.Chat
{
    public static class WhatsappHelper
    {
        /// <summary>
        /// Método responsável por retornar o status do template com base na string informada. 
        /// </summary>
        public static Util.StatusTemplate RetornaStatus(string status)
        {
            // APPROVED maps to AtivoQualidadePendente rather than a plain active state. Null or
            // any unrecognised string falls to EmAnalise, the same as PENDING.
            switch (status)
            {
                case "PENDING":
                    return Util.StatusTemplate.EmAnalise;
                case "REJECTED":
                    return Util.StatusTemplate.Rejeitado;
                case "APPROVED":
                    return Util.StatusTemplate.AtivoQualidadePendente;
                default:
                    return Util.StatusTemplate.EmAnalise;
            }
        }

        public static Util.MidiaTemplate RetornaMidia(string midia)
        {
            switch (midia)
            {
                case "DOCUMENT":
                    return Util.MidiaTemplate.Documento;
                case "IMAGE":
                    return Util.MidiaTemplate.Imagem;
                default:
                    return Util.MidiaTemplate.Documento;
            }
        }

        /// <summary>
        /// Both media kinds collapse to a single Midia header, and RetornaMidia is what tells them
        /// apart. Anything else, including null, is treated as text.
        /// </summary>
        public static Util.CabecalhoTemplate RetornaCabecalho(string cabecalho)
        {
            switch (cabecalho)
            {
                case "DOCUMENT":
                case "IMAGE":
                    return Util.CabecalhoTemplate.Midia;
                case "TEXT":
                    return Util.CabecalhoTemplate.Texto;
                default:
                    return Util.CabecalhoTemplate.Texto;
            }
        }

        public static Util.CategoriaTemplate RetornaCategoria(string categoria)
        {
            switch (categoria)
            {
                case "MARKETING":
                    return Util.CategoriaTemplate.Marketing;
                case "AUTHENTICATION":
                    return Util.CategoriaTemplate.Authentication;
                case "UTILITY":
                    return Util.CategoriaTemplate.Utility;
                default:
                    return Util.CategoriaTemplate.Marketing;
            }
        }

        /// <summary>
        /// Método responsável por converter o texto html para o formato do Whatsapp.
        /// </summary>
        public static string ConverteHtmlToWhatsapp(string texto)
        {
            // The lazy (.*?) pairs each opening tag with the nearest closing tag, so
            // "<strong>a</strong> and <strong>b</strong>" becomes "*a* and *b*" rather than one
            // span.
            string converted = Regex.Replace(texto, "<strong>(.*?)</strong>", "*$1*");
            converted = Regex.Replace(converted, "<em>(.*?)</em>", "_$1_");
            // Matches <br>, <br/> and <br /> and drops them without inserting anything, so only
            // newline characters already present in the text remain as breaks.
            converted = Regex.Replace(converted, "<br\\s?/?>", string.Empty);
            return converted;
        }

        public static string ConverteWhatsappToHtml(string whatsappText)
        {
            // Bold is converted before italics. Each marker pairs with the next one of its kind,
            // so any two asterisks or underscores in the text become a tag pair.
            string converted = Regex.Replace(whatsappText, @"\*(.*?)\*", "<strong>$1</strong>");
            converted = Regex.Replace(converted, @"_(.*?)_", "<em>$1</em>");
            converted = AdicionarQuebraDeLinhaHtml(converted);
            return converted;
        }
        private static string AdicionarQuebraDeLinhaHtml(string input)
        {
            // A run of newlines is captured whole and gets a single <br /> after it, so "a\n\nb"
            // becomes "a\n\n<br />b".
            var regex = new Regex(@"(\n+)");
            return regex.Replace(input, "$1<br />");
        }

    }
}
