namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce.Entidades
{
    /// <summary>
    /// A client's code at a store (TAB_ClientesECommerce), as the order integration records it. A
    /// Cod above zero names the row to update.
    /// </summary>
    public class MV_ClientesECommerce
    {
        public int Cod { get; set; }
        public int CodClientes { get; set; }
        public int CodECommerce { get; set; }
        public string CodigoClienteIntegracao { get; set; }
    }
}
