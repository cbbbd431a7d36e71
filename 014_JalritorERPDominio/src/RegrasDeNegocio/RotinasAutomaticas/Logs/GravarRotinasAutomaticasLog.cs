/*
 * Records one automatic-routine log entry. Gravar always adds a new TAB_RotinasAutomaticasLog
 * built from the given Rotina, Data and Descricao, ignores Cod, and saves only when
 * persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs
{

    public class GravarRotinasAutomaticasLog
    {
        private DataBaseEntities db;

        public GravarRotinasAutomaticasLog(DataBaseEntities db = null )
        {
            if (db != null)
            {
                this.db = db;
            }
            else
            {
                this.db = new DataBaseEntities();
            }
        }

        public TAB_RotinasAutomaticasLog Gravar(MV_RotinasAutomaticasLog rotinasAutomaticasLog, bool persisteEntidade)
        {
            try
            {
                TAB_RotinasAutomaticasLog rotLog = new TAB_RotinasAutomaticasLog();

                rotLog.Rotina = rotinasAutomaticasLog.Rotina;
                rotLog.Data = rotinasAutomaticasLog.Data;
                rotLog.Descricao = rotinasAutomaticasLog.Descricao;
                
                db.TAB_RotinasAutomaticasLog.Add(rotLog);

                if (persisteEntidade)
                    db.SaveChanges();

                return rotLog;
            }
            catch (RegraDeNegocioException e)
            {
                // Only RegraDeNegocioException is caught and rewrapped, keeping its message and
                // passing the original as inner exception; any other exception passes through
                // unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
