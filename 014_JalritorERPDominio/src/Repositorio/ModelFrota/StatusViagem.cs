/*
 * Trip status: open (0, the default) or finished (1).
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    public enum StatusViagem
    {
        [Description("Aberta")]
        Aberta = 0,
        [Description("Finalizada")]
        Finalizada = 1
    }
}
