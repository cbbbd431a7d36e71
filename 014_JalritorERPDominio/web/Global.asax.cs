using System.Web.Http;

namespace Jalritor.ERP.Web
{
    /// <summary>
    /// The web application of the ERP's Web API: on start it registers the routes of the
    /// ApiController classes of Jalritor.ERP.Dominio.
    /// </summary>
    public class WebApiApplication : System.Web.HttpApplication
    {
        protected void Application_Start()
        {
            GlobalConfiguration.Configure(WebApiConfig.Register);
        }
    }
}
