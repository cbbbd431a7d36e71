/*
 * Marks an action as a delivery (1) or a reversal (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoAcao
    {
        [Description("Entrega")]
        Entrega = 1,
        [Description("Estorno")]
        Estorno = 2
    }
}
