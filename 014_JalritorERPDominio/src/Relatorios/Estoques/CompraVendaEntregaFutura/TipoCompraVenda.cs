using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.CompraVendaEntregaFutura
{
    /// <summary>
    /// Defini se a operação de Compra ou Venda
    /// </summary>
    public enum TipoCompraVenda
    {
        /// <summary>
        /// Zero is Compra, so an unset value reads as purchase.
        /// </summary>
        [Description("Compra")]
        Compra = 0,
        [Description("Venda")]
        Venda = 1
    }

}
