// The periods of the purchase assistant (AuxiliarCompras): the periods the filter asks for, the months
// they cover and the quantities grouped by month.
using System;

namespace Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.Entidades
{
    /// <summary>
    /// A period of the filter, from DataInicial to DataFinal; SequencialPeriodo orders the columns.
    /// </summary>
    public class Periodo
    {
        public int SequencialPeriodo { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
    }

    /// <summary>
    /// One month (Ano, Mes) of a period of the filter.
    /// </summary>
    public class MV_PeriodosAuxiliarCompras
    {
        public int Ano { get; set; }
        public int Mes { get; set; }
        public int Periodo { get; set; }
    }

    /// <summary>
    /// A column of a period: a month (or the period's average or total, by name in Mes) with its
    /// quantity and the quantity of the product's package.
    /// </summary>
    public class MV_AgrupamentoMeses
    {
        public string DescricaoPeriodo { get; set; }
        public int Ano { get; set; }
        public string Mes { get; set; }
        public decimal Quantidade { get; set; }
        public decimal QuantidadeEmbalagem { get; set; }
        public string UnidadeEmbalagem { get; set; }
    }
}
