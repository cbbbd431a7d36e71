/*
 * Loads one conformity term by primary key. When the term is missing it throws
 * RegraDeNegocioException instead of returning null, so callers never need a null check.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade
{
    public class PesquisarTermosDeConformidade
    {
        private DataBaseEntities _db;

        public PesquisarTermosDeConformidade(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_SementesTermosConformidade Pesquisar(int cod)
        {
            // Find first checks entities the shared context already tracks, then queries the
            // database.
            TAB_SementesTermosConformidade termosConformidade = _db.TAB_SementesTermosConformidade.Find(cod);
            if (termosConformidade == null)
                throw new RegraDeNegocioException("Pesquisa de Termo de Conformidade não encontrado, realize a pesquisa novamente.");

            return termosConformidade;
        }
    }
}
