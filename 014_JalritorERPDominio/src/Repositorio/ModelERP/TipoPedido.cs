/*
 * Order kind: purchase (67) or sale (86). The values are not consecutive.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoPedido
    {
        [Description("Compra")]
        Compra = 67,
        [Description("Venda")]
        Venda = 86
    }
}
