/*
 * Plain data holder for one stock line: product identification codes, quantity and unit, unit
 * price, tax situation and rate, and acquisition and ICMS totals. It has no behaviour of its own.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    public class BlocoXEstoque
    {
        public string Descricao { get; set; }
        public string CodigoGTIN { get; set; }
        public string CodigoCEST { get; set; }
        public string CodigoNCMSH { get; set; }
        public int CodigoProprio { get; set; }
        /// <summary>
        /// Quantity and the monetary fields are nullable, so a value that was never filled stays
        /// null rather than reading as zero.
        /// </summary>
        public decimal? Quantidade { get; set; }
        public string Unidade { get; set; }
        public decimal? ValorUnitario { get; set; }
        public string SituacaoTributaria { get; set; }
        public decimal? Aliquota { get; set; }
        public string Ippt { get; set; }
        public decimal? QuantidadeTotalAquisicao { get; set; }
        public decimal? ValorTotalAquisicao { get; set; }
        public decimal? ValorTotalICMSDebito { get; set; }
        public decimal? ValorBaseCalculoICMSST { get; set; }
        public decimal? ValorTotalICMSST { get; set; }
    }
}
