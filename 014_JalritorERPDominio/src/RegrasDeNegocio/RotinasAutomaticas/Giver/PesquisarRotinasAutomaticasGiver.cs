/*
 * Loads one Giver routine configuration by primary key with Find, using a supplied context or a
 * new one. It throws a business-rule error asking for a new search when the code does not exist.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver
{
    public class PesquisarRotinasAutomaticasGiver
    {
        private DataBaseEntities _db;

        public PesquisarRotinasAutomaticasGiver(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasGiver Pesquisar(int cod)
        {
            // Find checks entities already tracked by the context before it queries the database.
            var rotinasAutomaticasGiver = _db.TAB_RotinasAutomaticasGiver.Find(cod);

            if (rotinasAutomaticasGiver == null)
                throw new RegraDeNegocioException("Configuração de integração Giver não encontrada, realize a pesquisa novamente.");

            return rotinasAutomaticasGiver;
        }
    }
}
