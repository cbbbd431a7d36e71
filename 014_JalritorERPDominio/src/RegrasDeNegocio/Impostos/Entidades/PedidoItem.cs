/*
 * Holds the order-item figures used in tax calculation: product, service flag, lot, quantity, unit
 * value and discount fields.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades
{
    public class PedidoItem
    {
        public int Cod { get; set; }
        public int? CodPedidos { get; set; }
        public int? CodUsuarios { get; set; }
        public int CodProdutos { get; set; }
        public bool Servico { get; set; }
        public string Lote { get; set; }
        public decimal QuantidadeLiquida { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal ValorDescontoUnitario { get; set; } = 0;
        public decimal PercentualDesconto { get; set; } = 0;

        /// <summary>
        /// Gross total with no discount applied. For example, quantity 2 × unit 10.50 gives 21.00;
        /// ValorDescontoUnitario and PercentualDesconto are not subtracted here.
        /// </summary>
        public decimal ValorTotal => QuantidadeLiquida * ValorUnitario;
    }
}
