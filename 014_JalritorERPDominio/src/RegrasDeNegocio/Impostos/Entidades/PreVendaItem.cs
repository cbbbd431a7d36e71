/*
 * Holds the pre-sale item figures used in tax calculation. It extends the order-item fields with
 * the company and a unit surcharge.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades
{
    public class PreVendaItem
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int? CodPreVenda { get; set; }
        public int? CodUsuarios { get; set; }
        public int CodProdutos { get; set; }
        public bool Servico { get; set; }
        public string Lote { get; set; }
        public decimal QuantidadeLiquida { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal ValorDescontoUnitario { get; set; } = 0;
        public decimal PercentualDesconto { get; set; } = 0;
        public decimal ValorAcrescimoUnitario { get; set; } = 0;

        /// <summary>
        /// Gross total only. For example, quantity 3 × unit 4.00 gives 12.00; neither the discount
        /// fields nor ValorAcrescimoUnitario change it.
        /// </summary>
        public decimal ValorTotal => QuantidadeLiquida * ValorUnitario;
    }
}
