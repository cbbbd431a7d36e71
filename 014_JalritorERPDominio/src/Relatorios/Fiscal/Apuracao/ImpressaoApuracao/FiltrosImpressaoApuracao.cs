using System;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ImpressaoApuracao
{
    /// <summary>
    /// What the ICMS assessment printout is asked for: the company and period, the book's page
    /// number and whether a debit balance is carried to the next month (1) or paid (0).
    /// </summary>
    [Serializable]
    public class FiltrosImpressaoApuracao
    {
        public int CodEmpresas { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public int Pagina { get; set; }
        public int TransportarSaldoDevedor { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
    }
}
