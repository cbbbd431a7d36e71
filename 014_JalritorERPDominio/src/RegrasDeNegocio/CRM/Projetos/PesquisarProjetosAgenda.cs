/*
 * Loads one project agenda entry by primary key, using the caller's context when one is supplied,
 * and turns a missing row into a business error instead of returning null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos {
    public class PesquisarProjetosAgenda {

        private DataBaseEntities _db;

        public PesquisarProjetosAgenda(DataBaseEntities db = null) {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public crm_TAB_ProjetosAgenda Pesquisar(int cod) {
            // Find checks entities already tracked by the context before querying the database.
            var agenda = _db.crm_TAB_ProjetosAgenda.Find(cod);
            if (agenda == null)
                throw new RegraDeNegocioException("Agenda pesquisada não foi encontrada.");
            return agenda;
        }
    }
}
