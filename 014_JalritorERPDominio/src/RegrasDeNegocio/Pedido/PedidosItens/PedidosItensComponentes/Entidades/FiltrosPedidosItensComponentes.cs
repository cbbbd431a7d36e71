/*
 * Holds the order-item, product and company codes used as filters for order-item components.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes.Entidades
{
    public class FiltrosPedidosItensComponentes
    {
        public int CodPedidosItens { get; set; }
        public int CodProdutos { get; set; }
        public int CodEmpresas { get; set; }
    }
}
