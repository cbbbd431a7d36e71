using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.DTOs
{
    /// <summary>
    /// The period an indicator covers and, when split by a date grouping, each sub-period
    /// (first day, last day).
    /// </summary>
    public class MV_Datas
    {
        public MV_Datas()
        {
            Periodos = new Dictionary<DateTime, DateTime>();
        }

        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public Dictionary<DateTime, DateTime> Periodos { get; set; }
    }
}
