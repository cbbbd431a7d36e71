/*
 * Loads one conformity term lote by primary key. When the lote is missing it throws
 * RegraDeNegocioException instead of returning null, so callers need no null check.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade
{
    public class PesquisarTermosDeConformidadeLotes
    {
        private DataBaseEntities _db;

        public PesquisarTermosDeConformidadeLotes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_SementesTermosConformidadeLotes Pesquisar(int cod)
        {
            // Find returns an entity already tracked by the shared context before querying the
            // database.
            TAB_SementesTermosConformidadeLotes termosConformidadeLotes = _db.TAB_SementesTermosConformidadeLotes.Find(cod);
            if (termosConformidadeLotes == null)
                throw new RegraDeNegocioException("Pesquisa de Termo de Conformidade não encontrado, realize a pesquisa novamente.");

            return termosConformidadeLotes;
        }
    }
}
