/*
 * Selects what a process integrates with: pre-sale (1) or order (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum IntegraCom
    {
        [Description("Pré-Venda")]
        PreVenda = 1,
        [Description("Pedido")]
        Pedido = 2
    }
}
