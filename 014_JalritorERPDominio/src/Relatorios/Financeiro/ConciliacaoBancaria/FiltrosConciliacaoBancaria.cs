using System;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria
{
    /// <summary>
    /// Filters of the bank reconciliation: one bank (and its company, for the logo) over a period of
    /// days. The names are only printed in the report's filter list.
    /// </summary>
    public class FiltrosConciliacaoBancaria
    {
        public int CodBancos { get; set; }

        public string Banco { get; set; }

        public int CodEmpresas { get; set; }

        public string Empresa { get; set; }

        public DateTime DataInicial { get; set; }

        public DateTime DataFinal { get; set; }

        public ModoImpressao ModoImpressao { get; set; }
    }
}
