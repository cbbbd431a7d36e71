using System;
using System.Web;

namespace Jalritor.Util.UI
{
    public static class CookieHelper
    {
        /// <summary>
        /// These three constants are cookie names used by callers; changing them makes browsers'
        /// existing cookies unreadable under the new name.
        /// </summary>
        public const string LoginPadrao = "tgKx/5hDizAA";
        public const string FormaAcesso = "I7TdLKxEwlcA";
        public const string Redireciona = "Ljoz8RKq4GkA";
        /// <summary>
        /// Mata o cookie
        /// </summary>
        /// <param name="NomeCookie">Nome do cookie</param>
        public static void MatarCookie(string NomeCookie) {
            // Expiring means sending the same cookie back dated one day in the past, so the
            // browser drops it; a cookie the request did not carry is left alone.
            HttpCookie Cookie = HttpContext.Current.Request.Cookies[NomeCookie];
            if (Cookie != null)
            {
                Cookie.Expires = DateTime.Now.AddDays(-1);
                HttpContext.Current.Response.Cookies.Add(Cookie);
            }
        }

        /// <summary>
        /// Grava o cookie com duração de 5 anos
        /// </summary>
        /// <param name="NomeCookie">Nome do cookie</param>
        public static void CriarCookiePermanente(string NomeCookie, string ValorCookie)
        {
            // The value is written as given, not URL-encoded, unlike CriarCookie; reading it
            // through ValorCookie still URL-decodes it, so values with '+' or '%' can come back
            // changed.
            HttpCookie Cookie = new HttpCookie(NomeCookie);
            Cookie.Value = ValorCookie;
            Cookie.Expires = DateTime.Now.AddYears(5);
            HttpContext.Current.Response.Cookies.Add(Cookie);
        }

        /// <summary>
        /// Grava o cookie de acordo com o parâmetro passado
        /// </summary>
        /// <param name="NomeCookie">Nome do cookie</param>
        public static void CriarCookie(string NomeCookie, string ValorCookie, int CookieDias = -1)
        {
            HttpCookie Cookie = new HttpCookie(NomeCookie);
            Cookie.Value = HttpUtility.UrlEncode(ValorCookie);
            // With the default of -1 no expiry is set, which makes it a session cookie that the
            // browser drops when it closes.
            if (CookieDias != -1) Cookie.Expires = DateTime.Now.AddDays(CookieDias);
            HttpContext.Current.Response.Cookies.Add(Cookie);
        }

        /// <summary>
        /// Retorna o valor do cookie
        /// </summary>
        /// <param name="NomeCookie">Nome do cookie</param>
        /// <returns>Valor do cookie</returns>
        public static string ValorCookie(string NomeCookie)
        {            
            // A missing cookie yields an empty string, never null.
            if (HttpContext.Current.Request.Cookies[NomeCookie] != null)
                return HttpUtility.UrlDecode(HttpContext.Current.Request.Cookies[NomeCookie].Value); 
            else
                return string.Empty;
        }
    }
}
