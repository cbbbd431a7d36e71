/*
 * Lists the relative date ranges an indicator can be filtered by, numbered 1 to 17 with Portuguese
 * labels. Values 1 to 10 match PeriodoAtualizacaoGrafico, but that enum inserts
 * EsteDiaSemanaPassada at 11, so from SemanaPassada onward each member here is one lower than
 * there; for example, EsseAno is 17 here and 18 there.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum FiltrosPeriodoIndicadores
    {
        [Description("Últimos 2 dias")]
        UltimosDoisDias = 1,
        [Description("Últimos 7 dias")]
        UltimosSeteDias = 2,
        [Description("Últimos 30 dias")]
        UltimosTrintaDias = 3,
        [Description("Últimos 90 dias")]
        UltimosNoventaDias = 4,
        [Description("Últimos 6 meses")]
        UltimosSeisMeses = 5,
        [Description("Últimos 1 ano")]
        UltimosUmAno = 6,
        [Description("Últimos 2 anos")]
        UltimosDoisAnos = 7,
        [Description("Últimos 5 anos")]
        UltimosCincoAnos = 8,
        [Description("Ontem")]
        Ontem = 9,
        [Description("Anteontem")]
        Anteontem = 10,
        [Description("Semana passada")]
        SemanaPassada = 11,
        [Description("Mês passado")]
        MesPassado = 12,
        [Description("Ano passado")]
        AnoPassado = 13,
        [Description("Hoje")]
        Hoje = 14,
        [Description("Essa semana")]
        EssaSemana = 15,
        [Description("Esse mês")]
        EsseMes = 16,
        [Description("Esse ano")]
        EsseAno = 17
    }
}
