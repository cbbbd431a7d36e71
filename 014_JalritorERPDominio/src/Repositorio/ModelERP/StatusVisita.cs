/*
 * Tells whether a visit is scheduled (1) or already done (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum StatusVisita
    {
        [Description("Agendada")]
        Agendada = 1,
        [Description("Realizada")]
        Realizada = 2
    }
}
