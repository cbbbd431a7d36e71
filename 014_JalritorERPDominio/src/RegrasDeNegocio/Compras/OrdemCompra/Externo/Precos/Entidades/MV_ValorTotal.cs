/*
 * Holds summed decimal totals for products, IPI, ST, ICMS and discounts; each starts at zero.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Externo.Precos.Entidades
{
    public class MV_ValorTotal
    {
        public decimal ValorTotalProdutos { get; set; }
        public decimal ValorTotalIPI { get; set; }
        public decimal ValorTotalST { get; set; }
        public decimal ValorTotalICMS { get; set; }
        public decimal ValorTotalDescontos { get; set; }                
    }
}
