/*
 * Interval for target values, per day, week or month, numbered 1 to 3.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum IntervaloMetasValores
    {
        [Description("Por Dia")]
        PorDia = 1,
        [Description("Por Semana")]
        PorSemana = 2,
        [Description("Por Mês")]
        PorMes = 3
    }
}
