using System;
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Comex.Chegadas
{
    /// <summary>
    /// Filter of the arrivals calendar: the processes' companies (required), the arrival period
    /// (either end may be open), process statuses and a part of the similarity group; the stock
    /// columns read the stock types given.
    /// </summary>
    public class FiltrosChegadas
    {
        public List<int> CodEmpresas { get; set; } = new List<int>();
        public List<int> TipoEstoque { get; set; } = new List<int>();
        public List<int> CodComexProcessosStatus { get; set; } = new List<int>();
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public string GrupoSimilaridade { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
    }
}
