/*
 * Looks up one product association by key through the context and turns a missing row into a
 * business-rule exception that asks the user to search again.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Associacoes
{
    public class PesquisarAssociacoes
    {
        private readonly DataBaseEntities _db;

        public PesquisarAssociacoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Never returns null: Find returns null for an unknown key, and that case becomes the
        /// exception.
        /// </summary>
        public TAB_ProdutosFornecedoresAssociar Pesquisar(int cod)
        {
            var entidade = _db.TAB_ProdutosFornecedoresAssociar.Find(cod);

            if (entidade == null)
                throw new RegraDeNegocioException("Associação não encontrada, realize a pesquisa novamente.");

            return entidade;
        }
    }
}
