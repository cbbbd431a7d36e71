/*
 * Lists the periods a chart can refresh over, numbered 0 to 19 with Portuguese labels.
 * FiltroDoIndicador at 0 is the default and is labelled as the indicator's own filter.
 * EsteDiaSemanaPassada at 11 has no counterpart in FiltrosPeriodoIndicadores and pushes every
 * later member one higher than there. IntervaloDatas at 19 is the only member labelled as an
 * explicit date interval.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum PeriodoAtualizacaoGrafico
    {
        [Description("Filtro do Indicador")]
        FiltroDoIndicador = 0,
        [Description("Últimos 2 dias")]
        Ultimos2Dias = 1,
        [Description("Últimos 7 dias")]
        Ultimos7Dias = 2,
        [Description("Últimos 30 dias")]
        Ultimos30Dias = 3,
        [Description("Últimos 90 dias")]
        Ultimos90Dias = 4,
        [Description("Últimos 6 meses")]
        Ultimos6Meses = 5,
        [Description("Últimos 1 ano")]
        UltimoAno = 6,
        [Description("Últimos 2 anos")]
        Ultimos2Anos = 7,
        [Description("Últimos 5 anos")]
        Ultimos5Anos = 8,
        [Description("Ontem")]
        Ontem = 9,
        [Description("Anteontem")]
        AnteOntem = 10,
        [Description("Este dia na semana passada")]
        EsteDiaSemanaPassada = 11,
        [Description("Semana passada")]
        SemanaPassada = 12,
        [Description("Mês passado")]
        MesPassado = 13,
        [Description("Ano passado")]
        AnoPassado = 14,
        [Description("Hoje")]
        Hoje = 15,
        [Description("Essa semana")]
        EssaSemana = 16,
        [Description("Esse mês")]
        EsseMes = 17,
        [Description("Esse ano")]
        EsseAno = 18,
        [Description("Intervalo de Datas")]
        IntervaloDatas = 19
    }
}
