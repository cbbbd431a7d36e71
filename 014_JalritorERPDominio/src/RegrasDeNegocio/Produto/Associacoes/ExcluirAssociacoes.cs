/*
 * Removes one product association by key from the context, throws a business-rule exception when
 * no row matches, and saves only when asked.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Associacoes
{
    public class ExcluirAssociacoes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Passing a context lets the removal join the caller's pending changes; otherwise a new
        /// context is created.
        /// </summary>
        public ExcluirAssociacoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Exclui um registro com base nas informações de associação de produtos
        /// </summary>
        /// <param name="codProdutosAssociacoes">Código para ser excluído.</param>
        public void Excluir(int codProdutosAssociacoes, bool persisteEntidade)
        {
            var produtosFornecedoresAssociar = _db.TAB_ProdutosFornecedoresAssociar.Find(codProdutosAssociacoes);

            if (produtosFornecedoresAssociar == null)
                throw new RegraDeNegocioException("Não foi possível remover, associação não encontrada.");

            _db.TAB_ProdutosFornecedoresAssociar.Remove(produtosFornecedoresAssociar);

            // With persisteEntidade false, the removal stays pending in the context until the
            // caller runs SaveChanges, so several changes can commit together.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
