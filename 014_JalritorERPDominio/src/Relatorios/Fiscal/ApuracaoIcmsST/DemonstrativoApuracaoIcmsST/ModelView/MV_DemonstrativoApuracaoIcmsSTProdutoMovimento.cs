/*
 * One movement line of the ICMS ST statement: product, date, customer, invoice number and credit,
 * debit and difference values. The report sums these lines per product and also lists them per
 * product in a subreport.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST.ModelView
{
    public class MV_DemonstrativoApuracaoIcmsSTProdutoMovimento
    {
        public int CodProdutos { get; set; }
        public string Produtos { get; set; }
        public DateTime Data { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public int NumeroNota { get; set; }
        public decimal ValorCredito { get; set; }
        public decimal ValorDebito { get; set; }
        public decimal ValorDiferenca { get; set; }
    }
}
