/*
 * Creates a lot row for an order item or updates the quantity of an existing one. Unlike the other
 * writers here, it has no flag to defer the save and always calls SaveChanges itself.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Lote.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensLote
{
    public class GravarPedidosItensLote
    {
        private DataBaseEntities _db;

        public GravarPedidosItensLote(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }
        
        public void Gravar(int codPedidosItens, MV_ItensLote lote)
        {
            try
            {
                TAB_PedidosItensLote tab_PedidosItensLote = null;

                // Cod 0 means a new lot, built entirely from the view model and added. Any other
                // Cod is looked up by key, and a missing row raises a business-rule exception.
                if (lote.Cod == 0)
                {
                    tab_PedidosItensLote = new TAB_PedidosItensLote()
                    {
                        CodPedidosItens = codPedidosItens,
                        Lote = lote.Lote,
                        Fabricacao = lote.Fabricacao,
                        Validade = lote.Validade,
                        Quantidade= lote.Quantidade
                    };
                    _db.TAB_PedidosItensLote.Add(tab_PedidosItensLote);
                }
                else
                {
                    tab_PedidosItensLote = _db.TAB_PedidosItensLote.Find(lote.Cod);
                    if (tab_PedidosItensLote == null)
                        throw new RegraDeNegocioException("Lote não foi encontrado, não foi possível realizar a atualização");

                    // Only Quantidade is copied for an existing lot, so its lot number and dates
                    // stay as stored.
                    tab_PedidosItensLote.Quantidade = lote.Quantidade;
                    _db.Entry(tab_PedidosItensLote).Property(x => x.Quantidade).IsModified = true;
                }


                _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
