/*
 * Holds one component of an order item: product, quantity and lot, linked to its parent item by
 * CodPedidosItens.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes.Entidades
{
    public class PedidosItensComponentes
    {
        /// <summary>
        /// Internal, so only this assembly can set or read the parent order-item entity.
        /// </summary>
        internal TAB_PedidosItens TAB_PedidosItens { get; set; }
        public int Cod { get; set; }
        public int CodPedidosItens { get; set; }
        public int CodProdutos { get; set; }
        public decimal Quantidade { get; set; }
        public string Lote { get; set; }
    }
}
