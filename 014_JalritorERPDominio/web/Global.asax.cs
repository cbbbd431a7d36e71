using System;
using System.Configuration;
using System.Data.SqlClient;
using System.IO;
using System.Web.Http;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;

namespace Jalritor.ERP.Web
{
    /// <summary>
    /// The web application of the ERP's Web API: on start it registers the routes of the
    /// ApiController classes of Jalritor.ERP.Dominio, makes or updates the ERP's database through
    /// the database updater (001), makes the HangFire user when the database lacks it, starts the
    /// background job server of the automatic routines on the ERP's database and schedules the
    /// routines the database holds; on end it stops the server. The domain's OWIN start-up
    /// (HangfireStartup: dashboard and job server, SignalR, as the settings say) is run by the OWIN
    /// host for System.Web, which Web.config's owin:appStartup points at it and whose handler serves
    /// /hangfire and /signalr.
    /// </summary>
    public class WebApiApplication : System.Web.HttpApplication
    {
        protected void Application_Start()
        {
            GlobalConfiguration.Configure(WebApiConfig.Register);

            var conexao = new SqlConnectionStringBuilder(ConfigurationManager.ConnectionStrings["DataBaseEntities"].ConnectionString);

            // The rules and jobs read the installation's connection file (conn.xml) beside the application, which the
            // database updater writes where the ERP is installed (from an older conn.webinfo there); without either, it
            // is written from the same connection
            var conn = new Jalritor.Util.Conn.Connection();
            if (!conn.VerificaExistenciaArquivoConn() && !File.Exists(Path.Combine(conn.DiretorioConn, "conn.webinfo")))
            {
                conn.Server = conexao.DataSource;
                conn.User = conexao.UserID;
                conn.Password = conexao.Password;
                conn.DataBase.Add(new Jalritor.Util.Conn.DataBase { DataBaseName = conexao.InitialCatalog });
                conn.Write();
            }

            // The database updater makes each database the connection file names, or brings it up to this version
            // (ApplicationVersion); the API serves even when that fails
            try
            {
                string atualizacao = new AtualizacaoDataBase.RealizaAtualizacao().Atualizar();
                if (!string.IsNullOrEmpty(atualizacao))
                    System.Diagnostics.Trace.TraceError("The database was not made or updated: {0}", atualizacao);
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.TraceError("The database was not made or updated: {0}", ex);
            }

            // The job server logs in as the HangFire user, made here when the database lacks it
            try
            {
                var usuarioHangfire = new UsuarioHangfire();
                if (!usuarioHangfire.VerificaUsuarioExiste())
                    usuarioHangfire.CriarUsuario();
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.TraceError("The HangFire user was not made: {0}", ex);
            }

            HangfireBootstrapper.Instance.Start(conexao.DataSource, conexao.InitialCatalog);

            // Schedules again every automatic routine the database holds (each as its plan module
            // allows); the API serves even when that fails
            try
            {
                new Jobs().CreateJobs();
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.TraceError("The automatic routines were not scheduled: {0}", ex);
            }
        }

        protected void Application_End(object sender, EventArgs e)
        {
            HangfireBootstrapper.Instance.Stop();
        }
    }
}
