using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades
{
    /// <summary>
    /// A goal of an indicator: the grouping it is set for (a code, or a period label for date
    /// groupings), its value and the period it covers.
    /// </summary>
    public class MetaValores
    {
        public string Agrupamento { get; set; }
        public decimal Valor { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
    }
}
