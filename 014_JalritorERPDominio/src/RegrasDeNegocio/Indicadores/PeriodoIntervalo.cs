/*
 * Period granularity from Ano at 1 to Dia at 6, using the same numbering as TipoPeriodoData and
 * the date groupings.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum PeriodoIntervalo
    {
        [Description("Ano")]
        Ano = 1,
        [Description("Semestre")]
        Semestre = 2,
        [Description("Trimestre")]
        Trimestre = 3,
        [Description("Mês")]
        Mes = 4,
        [Description("Semana")]
        Semana = 5,
        [Description("Dia")]
        Dia = 6
    }
}
