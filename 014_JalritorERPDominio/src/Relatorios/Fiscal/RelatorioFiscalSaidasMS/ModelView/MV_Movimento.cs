/*
 * Carries one line of the outgoing-invoice tax report: company, note, date, CFOP, client, product
 * and the amount of each tax, plus flags for listing and for returns. All members are plain
 * auto-properties except Documento, whose getter passes a non-empty stored value through
 * FormatHelper.CPF_CNPJ.
 */
using Evvavex.Cryptography;
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS.ModelView
{
    public class MV_Movimento
    {
        public int CodEmpresas { get; set; }
        public long NumeroNota { get; set; }
        public DateTime Data { get; set; }
        public string CFOP { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }

        /// <summary>
        /// Holds whatever the setter received, and the getter may overwrite it with formatted text.
        /// </summary>
        private string documento;
        public string Documento
        {
            get
            {
                // A null or empty value skips the formatter and comes back as stored; otherwise
                // the formatted result replaces the field before it is returned.
                if (!string.IsNullOrEmpty(documento))
                    documento = Evvavex.Util.FormatHelper.CPF_CNPJ(documento);
                return documento;
            }
            set
            {
                this.documento = value;
            }
        }
        public string Estado { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public decimal Quantidade { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal ValorTotal { get; set; }
        public decimal ValorFUNDERSUL { get; set; }
        public decimal ValorFUNDEMS { get; set; }
        public decimal ValorBaseICMS { get; set; }
        public decimal ValorICMS { get; set; }
        public decimal ValorCreditoPresumido { get; set; }
        public decimal ValorCreditoOutorgado { get; set; }
        public decimal ValorFADEFE { get; set; }
        public TipoBaseCalculo TipoBaseCalculo { get; set; }
        public bool ListarRelatorioFiscalSaidasMS { get; set; }
        public string Situacao { get; set; }
        public bool Devolucao { get; set; }
    }
}
