using System;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas
{
    /// <summary>
    /// Period of the panel from which its columns are worked out (Vendas.MontaPeriodos).
    /// </summary>
    public class MV_FiltrosPeriodo
    {
        public Enumerados.Agrupamento Agrupamento { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public int AnoComparacao { get; set; }
    }
}
