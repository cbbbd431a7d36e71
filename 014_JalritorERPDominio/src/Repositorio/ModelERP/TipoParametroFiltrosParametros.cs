/*
 * Tells whether a filter parameter belongs to a report or to an SQL query.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoParametroFiltrosParametros
    {
        [Description("Relatório")]
        ParametroRelatorio = 1,
        [Description("Consulta SQL")]
        ParametroConsultaSQL = 2
    }
}
