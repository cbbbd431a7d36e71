/*
 * Deletes one kit price row by key. The row is found, checked by the entity's Validar in delete
 * mode, removed from the context, and saved only when requested.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Precos
{
    public class ExcluirProdutosKitPrecos
    {
        private DataBaseEntities _db;

        public ExcluirProdutosKitPrecos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Exclui um registro com base nas informações de Produtos kit preço
        /// </summary>
        /// <param name="codProdutosKitsPrecos">Código para ser excluído.</param>
        public void Excluir(int codProdutosKitsPrecos, bool persisteEntidade)
        {
            var produtosKitPrecos = _db.TAB_ProdutosKitPrecos.Find(codProdutosKitsPrecos);

            if (produtosKitPrecos == null)
                throw new RegraDeNegocioException("Não foi possível remover, preço do produto no kit não encontrado.");

            // Validation runs before Remove, so a rule failure thrown here leaves the context
            // without a pending deletion.
            produtosKitPrecos.Validar(TipoDeValidacao.Excluir, _db);

            _db.TAB_ProdutosKitPrecos.Remove(produtosKitPrecos);

            // Passing false leaves the deletion pending until the caller runs its own SaveChanges.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
