/*
 * Kinds of shared item: Indicador at 0, which is the default, and Dashboard at 1.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum EntidadeCompartilhada
    {
        [Description("Indicador")]
        Indicador = 0,

        [Description("Dashboard")]
        Dashboard = 1
    }
}
