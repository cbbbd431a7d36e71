/*
 * Holds a database context for activity priorities, using the one passed in or creating its own;
 * it has no other members.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades
{
    public class GravarPrioridades
    {
        private DataBaseEntities _db;

        public GravarPrioridades(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
    }
}
