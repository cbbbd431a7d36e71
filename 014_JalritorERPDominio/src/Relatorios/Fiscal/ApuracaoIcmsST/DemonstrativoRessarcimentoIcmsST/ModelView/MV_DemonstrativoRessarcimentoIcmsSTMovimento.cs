/*
 * Invoice-item row for the refund statement. It repeats the fields of
 * MV_DemonstrativoRessarcimentoIcmsST and adds the item code CodNotasItens, together with the
 * purchase-side ICMS and ICMS ST bases and rate texts that MV_NotasItensRessarcimento also
 * carries. The ICMS amount to refund comes last.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST.ModelView
{
    public class MV_DemonstrativoRessarcimentoIcmsSTMovimento
    {
        public int CodNotasItens { get; set; }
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
        public string AliquotaICMS { get; set; }
        public decimal BaseCalculoICMSST { get; set; }
        public decimal ValorICMSST { get; set; }
        public decimal BaseCalculoICMSCompra { get; set; }
        public decimal BaseCalculoICMSTCompra { get; set; }
        public string PercentualAliquotaICMSCompra { get; set; }
        public string PercentualAliquotaICMSSTCompra { get; set; }
        /// <summary>
        /// Unlike the field of the same name in MV_DemonstrativoRessarcimentoIcmsST, this value is
        /// nullable, so a row can have no refund amount.
        /// </summary>
        public decimal? ValorICMSRessarcir { get; set; }
    }
}
