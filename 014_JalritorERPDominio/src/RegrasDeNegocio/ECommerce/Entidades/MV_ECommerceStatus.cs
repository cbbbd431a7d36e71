namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Entidades
{
    /// <summary>
    /// One system status of the store's orders: the order status or the pre-sale status.
    /// </summary>
    public class MV_ECommerceStatus
    {
        public int Cod { get; set; }

        public int CodECommerce { get; set; }

        public int? CodPedidosStatus { get; set; }

        public int? CodPreVendaStatus { get; set; }
    }
}
