/*
 * Holds one client entry of the report: document, date, client name and code, and an amount.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS.ModelView
{
    public class MV_PDAGRO
    {
        public string Documento { get; set; }

        public DateTime Data { get; set; }

        public string Cliente { get; set; }

        public int CodClientes { get; set; }

        public decimal Valor { get; set; }
    }

}
