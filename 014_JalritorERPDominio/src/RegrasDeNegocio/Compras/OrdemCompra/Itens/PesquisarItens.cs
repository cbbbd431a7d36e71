/*
 * Looks up a purchase-order item by key through the context's Find, which may answer from entities
 * it already tracks. When the key is unknown it raises a business-rule exception instead of
 * returning null. Passing a shared context keeps the item tracked alongside the caller's other
 * changes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Itens
{
    public class PesquisarItens
    {
        private DataBaseEntities _db;

        public PesquisarItens(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Pesquisa um item de compra pelo código.
        /// </summary>
        /// <param name="cod">Código</param>
        /// <returns></returns>
        public TAB_OrdemCompraItens Pesquisar(int cod)
        {
            var item = _db.TAB_OrdemCompraItens.Find(cod);

            if (item == null)
                throw new RegraDeNegocioException("Item da cotação de compra não encontrado!");

            return item;
        }

    }
}
