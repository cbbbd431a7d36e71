/*
 * Date period granularity from DataAno at 1 to DataDia at 6, matching PeriodoIntervalo number for
 * number, so a cast between the two keeps the meaning.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum TipoPeriodoData
    {
        [Description("Ano")]
        DataAno = 1,
        [Description("Semestre")]
        DataSemestre = 2,
        [Description("Trimestre")]
        DataTrimestre = 3,
        [Description("Mes")]
        DataMes = 4,
        [Description("Semana")]
        DataSemana = 5,
        [Description("Dia")]
        DataDia = 6
    }
}
