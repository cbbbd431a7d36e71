/*
 * Turns app-relative paths that start with "~" into paths under the request's application root. It
 * also percent-escapes only the file-name part of a path and leaves the directory prefix as
 * written.
 */
using System;
using System.IO;
using System.Web;

namespace Jalritor.Util.UI
{
    /// <summary>
    /// Classe Helper com métodos de URL
    /// </summary>
    public static class UrlHelper
    {

        /// <summary>
        /// Resolver url baseado na url da página
        /// </summary>
        public static string ResolveUrl(string url, HttpContext context = null)
        {
            if (context == null)
                context = HttpContext.Current;

            if (string.IsNullOrEmpty(url))
            {
                throw new ArgumentException("url", "url can not be null or empty");
            }

            // Only input starting with "~" is rewritten; any other path is returned unchanged.
            if (url[0] != '~')
            {
                return url;
            }

            string applicationPath = context.Request.ApplicationPath;

            if (url.Length == 1)
            {
                return applicationPath;
            }

            int skip = 1;
            // Example: root "/app" with "~/img/a.png" gives "/app" + "/" + "img/a.png". Root "/"
            // gives "/" + "" + "img/a.png", so no double slash appears.
            string format = applicationPath.Length > 1 ? "/" : string.Empty;

            if (url[1] == '/' || url[1] == '\\')
            {
                skip = 2;
            }

            return applicationPath + format + url.Substring(skip);
        }

        public static string EscapeDataString(string NomeArquivo)
        {
            string nomeArquivo = Path.GetFileName(NomeArquivo);
            string caminhoArquivo = string.Empty;

            // The prefix is kept only when the file name starts after position 0. For example,
            // "docs/a b.pdf" splits into "docs/" and "a b.pdf", and the name becomes "a%20b.pdf".
            if(NomeArquivo.IndexOf(nomeArquivo) > 0)
                caminhoArquivo = NomeArquivo.Substring(0, NomeArquivo.IndexOf(nomeArquivo));

            nomeArquivo = Uri.EscapeDataString(nomeArquivo);

            if(string.IsNullOrEmpty(caminhoArquivo))
                NomeArquivo = nomeArquivo;
            else NomeArquivo = $"{caminhoArquivo}{nomeArquivo}";

            return NomeArquivo;
        }
    }
}
