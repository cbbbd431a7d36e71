// The filter of the outgoing-notes report for Mato Grosso do Sul.
using System;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS
{
    public class FiltrosRelatorioFiscalSaidasMS
    {
        /// <summary>
        /// Zero means no company, and the report refuses it.
        /// </summary>
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }

        /// <summary>
        /// Inclusive bounds of the notes' issue date; both are required.
        /// </summary>
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }

        /// <summary>
        /// Zero lists every product.
        /// </summary>
        public int CodProdutos { get; set; }
        public string Produto { get; set; }

        public bool NaoIncluirCreditoFADEFE { get; set; }

        public ModoImpressao ModoImpressao { get; set; }
    }
}
