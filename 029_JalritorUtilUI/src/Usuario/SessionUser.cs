/*
 * Keeps a user entity of type T in two stores under one per-application key: the ASP.NET session
 * and a cookie holding one subkey per property. The public CreateSession chooses that key and the
 * login page from the application value. It then either stores a given entity or restores one,
 * first from the session and otherwise by rebuilding it from the cookie through reflection over
 * T's properties. The internal CreateSession writes both stores. ClearSession and AbandonSession
 * use SessionName, which is set only by a prior public CreateSession call on the same instance.
 */
using Evvavex.Serialization.Json;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.ComponentModel;
using System.Text;
using System.Web;
using System.Web.Security;

namespace Jalritor.Util.UI.Usuario
{
    /// <summary>
    /// Classe com dados do Usuário
    /// </summary>
    public class SessionUser<T> where T : IEntidade, new()
    {
        private readonly HttpContext _context;

        #region Propriedades
        /// <summary>
        /// Nome da Sessão do Usuário
        /// </summary>
        private string SessionName { get; set; }

        /// <summary>
        /// Nome da Página de Login
        /// </summary>
        private string PageLogin { get; set; }

        private string LoginPadrao { get; set; }
        #endregion

        /// <summary>
        /// Construtor
        /// </summary>
        public SessionUser(HttpContext context)
        {
            if (context == null)
                _context = HttpContext.Current;
            else 
                _context = context;
        }

        /// <summary>
        /// Criar Sessão para o Usuário
        /// </summary>
        /// <param name="aplicativo">Aplicativo</param>
        public T CreateSession(Aplicativo aplicativo, T session)
        {
            // The key, default login and login page are set only here. A value not listed throws
            // before any store is read or written.
            switch (aplicativo)
            {
                case Aplicativo.EvvavexExpresso:
                    this.SessionName = "h305m/vBliMA";
                    this.LoginPadrao = "5W7skog1Pp8A";
                    this.PageLogin = "~/Login.aspx";
                    break;
                case Aplicativo.GestaoPonto:
                    this.SessionName = "I57dUnSFRf8A";
                    this.LoginPadrao = "Iu0Z7pcGZIEA";
                    this.PageLogin = "~/Login.aspx";
                    break;
                case Aplicativo.PortalPrestador:
                    this.SessionName = "NSr7Rt+Eh6AA";
                    this.LoginPadrao = "/qBZlulSbQAA";
                    this.PageLogin = "~/Login.aspx";
                    break;
                case Aplicativo.SaudeOcupacionalNotifica:
                    this.SessionName = "lnBoDtIqaosA";
                    this.LoginPadrao = "ylIcQIbjRU8A";
                    this.PageLogin = "~/Login.aspx";
                    break;
                case Aplicativo.SaudeOcupacionalPortalAcesso:
                    this.SessionName = "Nj1CHgS7FqQxbFbhtTA5yAA=";
                    this.LoginPadrao = "EtXbRuLNCSIA";
                    this.PageLogin = "~/Login.aspx";
                    break;
                default:
                    throw new RegraDeNegocioException("Aplicativo não informado para criar a sessão do usuário! Entre em contato com o suporte.");
            }

            // A non-null entity passed in wins: it overwrites both stores and nothing is read
            // back.
            if (session != null)
            {
                CreateSession(session);
                return session;
            }

            #region session == null
            // The session is checked first. An entity found there is returned as it is, without
            // rewriting the cookie. When Session is null, the lookup falls through to the cookie.
            if (_context.Session != null) if (_context.Session[this.SessionName] != null) session = (T)_context.Session[this.SessionName];

            if (session == null)
            {
                HttpCookie _httpCookie = _context.Request.Cookies[this.SessionName];
                // CreateSession seals the cookie with the application's machine key; a cookie that
                // does not unseal was not written there and restores no user.
                try { if (_httpCookie != null) _httpCookie = new HttpCookie(this.SessionName, Encoding.UTF8.GetString(MachineKey.Unprotect(HttpServerUtility.UrlTokenDecode(_httpCookie.Value), this.SessionName))); }
                catch (Exception) { _httpCookie = null; }
                if (_httpCookie != null)
                {
                    // Each property is matched to the cookie subkey named by its Description. That
                    // is the same name the internal CreateSession writes under, so reading and
                    // writing stay in step. A property with no matching subkey keeps the value new
                    // T() gave it.
                    PropertyDescriptorCollection propriedades = TypeDescriptor.GetProperties(typeof(T));
                    session = new T();
                    foreach (PropertyDescriptor propriedade in propriedades)
                    {
                        if (_httpCookie[propriedade.Description] != null)
                        {
                            dynamic valorDynamic = HttpUtility.UrlDecode(_httpCookie[propriedade.Description]);

                            // Enums are parsed by name, which matches the ToString text written by
                            // the internal CreateSession. A name that isn't defined makes
                            // Enum.Parse throw.
                            if (propriedade.PropertyType.IsEnum)
                            {
                                propriedade.SetValue(session, Enum.Parse(propriedade.PropertyType, valorDynamic));
                            }
                            else if (propriedade.PropertyType == typeof(DateTime?) || propriedade.PropertyType == typeof(DateTime))
                            {
                                // An empty stored date leaves a DateTime? property unset and sets
                                // a plain DateTime to DateTime.MinValue.
                                if (String.IsNullOrEmpty(valorDynamic))
                                {
                                    if (propriedade.PropertyType != typeof(DateTime?))
                                        propriedade.SetValue(session, DateTime.MinValue);
                                }
                                else
                                {
                                    // Nullable types are converted to their underlying type first.
                                    // For example, "5" for an int? property becomes the int 5
                                    // before it is assigned.
                                    propriedade.SetValue(session, Convert.ChangeType(valorDynamic, Nullable.GetUnderlyingType(propriedade.PropertyType) ?? propriedade.PropertyType));
                                }
                            }
                            else
                            {
                                propriedade.SetValue(session, Convert.ChangeType(valorDynamic, Nullable.GetUnderlyingType(propriedade.PropertyType) ?? propriedade.PropertyType));
                            }
                        }
                    }

                    // Writing the rebuilt entity again puts it into Session, so a later call on
                    // the same session is served from there.
                    CreateSession(session);
                }
            }
            #endregion

            return session;
        }

        internal void CreateSession(T session)
        {
            var propriedades = TypeDescriptor.GetProperties(typeof(T));
            var httpCookie = new HttpCookie(this.SessionName);
            foreach (PropertyDescriptor propriedade in propriedades)
            {
                // A null property value is written as DBNull's text. Every value is URL-encoded
                // here and URL-decoded when it is read back.
                var valor = HttpUtility.UrlEncode((propriedade.GetValue(session) ?? DBNull.Value).ToString());
                httpCookie.Values.Add(propriedade.Description, valor);
            }
            // The values are sealed with the application's machine key, so the client can neither
            // read nor change them.
            httpCookie.Value = HttpServerUtility.UrlTokenEncode(MachineKey.Protect(Encoding.UTF8.GetBytes(httpCookie.Value), this.SessionName));

            // The cookie goes out with this response, so it can be read back on the next request
            // from the client.
            _context.Response.Cookies.Add(httpCookie);

            // Without session state only the cookie is written, and later restores always take the
            // cookie path.
            if (_context.Session != null)
            {
                _context.Session[this.SessionName] = session;
            }

        }

        ///<summary>
        ///Limpar o cookie e a sessão do usuário mantendo o <see cref="HttpContext"/> inalterado.
        ///</summary>
        public void ClearSession()
        {
            // Unlike AbandonSession, this clears the session items and the cookie but keeps the
            // session alive and does not redirect. It needs a non-null Session.
            CookieHelper.MatarCookie(this.SessionName);
            _context.Session.Clear();
        }

        ///<summary>
        ///Faz Logout("Sai") do sistema e da Sessão
        ///</summary>
        ///<param name="RedirecionaLogin">Variável para avaliar se é para redirecionar para página de login</param>
        ///<param name="MemorizarUrl">Variável para avaliar se é para gravar a url que estava antes do login</param>
        public void AbandonSession(bool RedirecionaLogin = true, bool MemorizarUrl = false)
        {
            _context.Session.Abandon();
            CookieHelper.MatarCookie(this.SessionName);

            // Saves the URL of the current request in a cookie before any redirect, so that it can
            // be recovered after login.
            if (MemorizarUrl)
            {
                string urlLogin = _context.Request.Url.OriginalString;
                CookieHelper.CriarCookie("Ljoz8RKq4GkA", urlLogin, -1);
            }

            // Response.Redirect with a single argument ends the current response, so no code after
            // it runs in this request.
            if (RedirecionaLogin)
                _context.Response.Redirect(this.PageLogin);
        }
    }
}
