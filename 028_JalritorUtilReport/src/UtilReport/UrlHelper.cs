/*
 * Turns application-relative URLs starting with ~ into paths under the current request's
 * application path; other URLs are returned unchanged.
 */
using System;
using System.Web;

namespace Jalritor.Util.Report.UtilReport
{
    class UrlHelper
    {
        public static string ResolveUrl(string url)
        {
            if (String.IsNullOrEmpty(url))
            {
                throw new ArgumentException("url", "url can not be null or empty");
            }

            if (url[0] != '~')
            {
                return url;
            }

            string appPath = HttpContext.Current.Request.ApplicationPath;
            if (url.Length == 1)
            {
                return appPath;
            }

            int urlIx = 1;
            // A slash is added only when the application path is not the root: with /app,
            // ~/img/a.png gives /app/img/a.png; with /, it gives /img/a.png.
            string appSlash = (appPath.Length > 1) ? "/" : string.Empty;
            if (url[1] == '/' || url[1] == '\\')
            {
                urlIx = 2;
            }

            return appPath + appSlash + url.Substring(urlIx);
        }
    }
}
