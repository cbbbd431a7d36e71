/*
 * Starts at 1 with Description labels; the default 0 matches no named member.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public enum SituacaoVisita
    {
        [Description("Normal")]
        Normal = 1,
        [Description("Cancelada")]
        Cancelada = 2
    }
}
