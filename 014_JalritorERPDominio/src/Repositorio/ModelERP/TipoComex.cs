/*
 * Tells whether a foreign-trade record is a process (1) or an order (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoComex
    {
        [Description("Processo")]
        Processo = 1,
        [Description("Pedido")]
        Pedido = 2
    }
}
