using System;
using System.Configuration;
using System.Data.SqlClient;
using System.Web.Http;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;

namespace Jalritor.ERP.Web
{
    /// <summary>
    /// The web application of the ERP's Web API: on start it registers the routes of the
    /// ApiController classes of Jalritor.ERP.Dominio and starts the background job server of the
    /// automatic routines on the ERP's database; on end it stops the server.
    /// </summary>
    public class WebApiApplication : System.Web.HttpApplication
    {
        protected void Application_Start()
        {
            GlobalConfiguration.Configure(WebApiConfig.Register);

            var conexao = new SqlConnectionStringBuilder(ConfigurationManager.ConnectionStrings["DataBaseEntities"].ConnectionString);
            HangfireBootstrapper.Instance.Start(conexao.DataSource, conexao.InitialCatalog);
        }

        protected void Application_End(object sender, EventArgs e)
        {
            HangfireBootstrapper.Instance.Stop();
        }
    }
}
