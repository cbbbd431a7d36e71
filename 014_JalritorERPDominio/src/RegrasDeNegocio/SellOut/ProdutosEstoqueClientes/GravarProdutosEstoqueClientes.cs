// Records the stock a customer informs of a product.
using Jalritor.ERP.Dominio.RegrasDeNegocio.SellOut.ProdutosEstoqueClientes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelSellOut;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.SellOut.ProdutosEstoqueClientes
{
    public class GravarProdutosEstoqueClientes
    {
        /// <summary>
        /// The context every call works on. When the caller passes its own context, the added or
        /// modified row joins that caller's pending changes.
        /// </summary>
        private DataBaseEntities _db;

        public GravarProdutosEstoqueClientes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Edit false adds a new row (each informed stock is kept with its date); Edit true
        /// changes the row of the given Cod. With persisteEntidade false the caller's SaveChanges
        /// writes it.
        /// </summary>
        public sellout_TAB_ProdutosEstoqueClientes Gravar(MV_ProdutosEstoqueClientes mvProdutosEstoqueClientes, bool persisteEntidade)
        {
            sellout_TAB_ProdutosEstoqueClientes tabProdutosEstoqueClientes;

            // Find looks in the context first and then the database, so the edited row is tracked
            // before its fields are overwritten.
            if (mvProdutosEstoqueClientes.Edit)
            {
                tabProdutosEstoqueClientes = _db.sellout_TAB_ProdutosEstoqueClientes.Find(mvProdutosEstoqueClientes.Cod);
                // An unknown Cod throws before anything is changed in the context.
                if (tabProdutosEstoqueClientes == null)
                    throw new RegraDeNegocioException("Estoque do cliente não encontrado.");
            }
            else
                tabProdutosEstoqueClientes = new sellout_TAB_ProdutosEstoqueClientes();

            // All four fields are overwritten on edit too, so the caller must send the full row.
            // DataCriacao gets no default here.
            tabProdutosEstoqueClientes.CodClientes = mvProdutosEstoqueClientes.CodClientes;
            tabProdutosEstoqueClientes.CodProdutos = mvProdutosEstoqueClientes.CodProdutos;
            tabProdutosEstoqueClientes.Quantidade = mvProdutosEstoqueClientes.Quantidade;
            tabProdutosEstoqueClientes.DataCriacao = mvProdutosEstoqueClientes.DataCriacao;

            // Setting Modified marks every property as changed, so the update writes all columns,
            // not only the ones that differ.
            if (mvProdutosEstoqueClientes.Edit)
                _db.Entry(tabProdutosEstoqueClientes).State = System.Data.Entity.EntityState.Modified;
            else
                _db.sellout_TAB_ProdutosEstoqueClientes.Add(tabProdutosEstoqueClientes);

            if (persisteEntidade)
                _db.SaveChanges();

            // The returned entity stays tracked, so later changes to it are written by the next
            // SaveChanges on this context.
            return tabProdutosEstoqueClientes;
        }
    }
}
