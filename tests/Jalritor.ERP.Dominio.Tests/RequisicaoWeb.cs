using System;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Web;
using System.Web.SessionState;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// A request of a web application in a folder of its own, for the code that reads the current
    /// request; and the program's configuration, which a request replaces with the web application's.
    /// </summary>
    internal static class RequisicaoWeb
    {
        /// <summary>
        /// Makes the request of the page current; what the response sends lands in saida.
        /// </summary>
        public static HttpContext Abrir(string nome, string pagina, TextWriter saida)
        {
            var pasta = Path.Combine(Path.GetTempPath(), nome + "_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(pasta);
            AppDomain.CurrentDomain.SetData(".appPath", pasta + Path.DirectorySeparatorChar);
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            AppDomain.CurrentDomain.SetData(".appDomain", "*");
            AppDomain.CurrentDomain.SetData(".hostingVirtualPath", "/");
            AppDomain.CurrentDomain.SetData(".hostingInstallDir", pasta);
            HttpContext.Current = new HttpContext(new System.Web.Hosting.SimpleWorkerRequest(pagina, "", saida));
            return HttpContext.Current;
        }

        /// <summary>
        /// The same with a session, whose items are returned.
        /// </summary>
        public static SessionStateItemCollection AbrirComSessao(string nome, string pagina)
        {
            var itens = new SessionStateItemCollection();
            SessionStateUtility.AddHttpSessionStateToContext(Abrir(nome, pagina, new StringWriter()), new HttpSessionStateContainer(nome, itens, new HttpStaticObjectsCollection(), 20, true,
                HttpCookieMode.UseCookies, SessionStateMode.InProc, false));
            return itens;
        }

        /// <summary>
        /// A request of the site sets the web configuration in the place of the program's (whose
        /// appSettings later tests read): the returned action puts the program's back.
        /// </summary>
        public static Action GuardaConfiguracao()
        {
            var campos = typeof(ConfigurationManager).GetFields(BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public)
                .Where(c => !c.IsLiteral && !c.IsInitOnly).ToDictionary(c => c, c => c.GetValue(null));
            return () =>
            {
                foreach (var campo in campos)
                    campo.Key.SetValue(null, campo.Value);
            };
        }
    }
}
