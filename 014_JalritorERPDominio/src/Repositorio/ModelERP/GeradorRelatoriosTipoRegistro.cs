/*
 * Marks a report generator entry as a filter (1) or a parameter (2), each with Description display
 * text.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum GeradorRelatoriosTipoRegistro
    {
        [Description("Filtro")]
        Filtro = 1,

        [Description("Parâmetro")]
        Parametro = 2
    }
}
