/*
 * Configures the OWIN pipeline from database settings. The Hangfire dashboard and server are
 * enabled only when the first DataBase record on the repository connection has
 * UtilizarRotinasAutomaticas set. SignalR is mapped when
 * ConfGeral.UtilizarGerenciadorComunicacaoWeb converts to true. Any exception is caught and
 * discarded, so startup goes on with only what was registered before it.
 */
using System;
using System.Linq;
using Hangfire;
using Owin;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.Conn;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire
{
    public class HangfireStartup
    {
       
        // Chamada pelo ASP.NET depois que o startup do app está completo.
        public void Configuration(IAppBuilder app)
        {

            try
            {
                DataBaseEntities db = new DataBaseEntities(true);
                Jalritor.ERP.Dominio.Repositorio.Conn connection = new Jalritor.ERP.Dominio.Repositorio.Conn(true, true);

                if (connection != null)
                {
                    // The count check means FirstOrDefault below returns a record, not null.
                    if (connection.connection.DataBase != null && connection.connection.DataBase.Count() > 0)
                    {
                        DataBase empresaConfig = connection.connection.DataBase.FirstOrDefault();

                        if (empresaConfig.UtilizarRotinasAutomaticas)
                        {
                            app.UseHangfireDashboard();
                            app.UseHangfireServer();

                        }
                    }
                }


                if (Evvavex.Util.ConversorHelper.Bool(db.ConfGeral.UtilizarGerenciadorComunicacaoWeb))
                {
                     app.MapSignalR();
                }



            }
            catch (Exception)
            {
            }


        }
    }
}
