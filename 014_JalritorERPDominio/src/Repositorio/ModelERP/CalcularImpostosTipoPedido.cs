using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Situação de como deve ser calculado os impostos
    /// </summary>
    public enum CalcularImpostosTipoPedido
    {
        /// <summary>
        /// AmbosPedidos (3) means taxes are calculated on both sales and purchase orders.
        /// </summary>
        [Description("Pedidos de venda")]
        PedidosVenda = 1,
        [Description("Pedidos de compra")]
        PedidosCompra = 2,
        [Description("Pedidos de compra e venda")]
        AmbosPedidos = 3
    }
}
