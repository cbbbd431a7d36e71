/*
 * Lot line of an order item, with lot and product as text and a nullable quantity.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    class PedidosItensLotes
    {
        public string Lote { get; set; }
        public string Produto { get; set; }
        public decimal? Quantidade { get; set; }
    }
}
