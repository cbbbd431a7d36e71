/*
 * Deletes one lot row of an order item together with the lot details and vehicle details
 * registered for that lot under the active user, all through one shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Lote.LotesDetalhes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensLote
{
    public class ExcluirPedidosItensLote
    {
        private DataBaseEntities _db;

        public ExcluirPedidosItensLote(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }

        public void Excluir(int cod, bool persisteEntidade)
        {
            try
            {
                var pedidoitemLote = _db.TAB_PedidosItensLote.Find(cod);

                // Both detail removals run with saving off, so they and the removal of the lot row
                // below are committed together by the single SaveChanges when persisteEntidade is
                // true.
                new ExcluirProdutosLotesDetalhes(_db).Excluir(_db.UsuarioAtivo.Cod, pedidoitemLote.TAB_PedidosItens.CodProdutos.GetValueOrDefault(), pedidoitemLote.Lote, false);
                new ExcluirProdutoVeiculoDetalhes(_db).Excluir(_db.UsuarioAtivo.Cod, pedidoitemLote.Lote, false);
                _db.TAB_PedidosItensLote.Remove(pedidoitemLote);
                if (persisteEntidade) _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
