/*
 * Row shape for the ICMS ST refund statement, with one row per invoice item. It holds the invoice
 * key and number, the issue date, the customer with CNPJ/CPF and state, the item number, and the
 * product with its barcode. It also holds the CFOP, quantity and unit, the ICMS and ICMS ST bases
 * and amounts, and the ICMS amount to refund.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST.ModelView
{
    public class MV_DemonstrativoRessarcimentoIcmsST
    {
        public string NFeID { get; set; }
        public int NumeroNota { get; set; }
        public DateTime DataEmissao { get; set; }
        public string DescricaoCliente { get; set; }
        public string CNPJCPF { get; set; }
        public string Estado { get; set; }
        public int Item { get; set; }
        public string CodigoBarra { get; set; }
        public int CodProdutos { get; set; }
        public string DescricaoProdutos { get; set; }
        public string CFOP { get; set; }
        public decimal Quantidade { get; set; }
        public string UN { get; set; }
        public decimal ValorTotal { get; set; }
        public decimal BaseCalculoICMS { get; set; }
        public decimal ValorICMS { get; set; }
        /// <summary>
        /// The rate is held as text, not as a number.
        /// </summary>
        public string AliquotaICMS { get; set; }
        public decimal ValorICMSRessarcir { get; set; }
        public decimal BaseCalculoICMSST { get; set; }
        public decimal ValorICMSST { get; set; }
    }
}
