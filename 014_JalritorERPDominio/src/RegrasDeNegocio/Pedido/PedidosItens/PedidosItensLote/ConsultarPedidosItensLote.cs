/*
 * Sums the Quantidade of every lot row of one order item with an untracked, read-only query.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensLote
{
    public class ConsultarPedidosItensLote
    {
        private DataBaseEntities _db;

        public ConsultarPedidosItensLote(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public decimal TotalAdicionado(int codPedidosItens)
        {
            // Sum over a nullable column yields null when no row matches, so the ?? turns that
            // case into 0.
            return _db.TAB_PedidosItensLote.AsNoTracking().Where(itl => itl.CodPedidosItens == codPedidosItens).Select(itl => itl.Quantidade).Sum() ?? 0;
        }
    }
}
