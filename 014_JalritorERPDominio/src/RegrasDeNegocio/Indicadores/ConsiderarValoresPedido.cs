/*
 * Chooses whether order values use the ordered quantity (0, the default) or the remaining balance
 * (1).
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum ConsiderarValoresPedido
    {
        [Description("Quantidade no Pedido")]
        QuantidadePedido = 0,
        [Description("Saldo do Pedido")]
        SaldoPedido = 1
    }
}
