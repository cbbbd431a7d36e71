/*
 * Loads one formulation by primary key through Find. When no row exists, it raises a business rule
 * exception whose message asks the user to search again, so callers never receive null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes
{
    public class PesquisarFormulacoes
    {
        private DataBaseEntities _db;

        public PesquisarFormulacoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_ProdutosFormulacoes Pesquisar(int cod)
        {
            var entidade = _db.TAB_ProdutosFormulacoes.Find(cod);
            if (entidade == null)
                throw new RegraDeNegocioException("Formulação não encontrada, realize a pesquisa novamente.");

            return entidade;
        }
    }
}
