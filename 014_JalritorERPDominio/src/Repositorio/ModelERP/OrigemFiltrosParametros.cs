/*
 * Tells which feature a filter parameter belongs to: the report generator (1) or dashboard
 * indicators (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum OrigemFiltrosParametros
    {
        [Description("GeradorRelatorios")]
        GeradorRelatorios = 1,
        [Description("IndicadoresDashboards")]
        IndicadoresDashboards = 2
    }
}
