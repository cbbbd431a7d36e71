/*
 * Holds per-product figures for ICMS ST retained at purchase. These are retained ICMS and ST
 * values, ST bases for purchase and inventory, rates, and FCP ST data, together with quantity and
 * issue date.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.ICMSSTRetidoAnteriormente.Entidades
{
    using System;
    
    public class MV_ProdutosICMSSTRetidoAnteriormente
    {
    
        /// <summary>
        /// Nullable, so a row can carry no company key, while CodProdutos is always an int.
        /// </summary>
        public Nullable<int> CodEmpresas { get; set; }
    
        public int CodProdutos { get; set; }
    
        public Nullable<int> CodNotasItensICMSSTRetidoCompra { get; set; }
    
        /// <summary>
        /// Nullable, unlike ValorICMSSTRetidoCompra right after it.
        /// </summary>
        public Nullable<decimal> ValorICMSRetidoCompra { get; set; }
    
        public decimal ValorICMSSTRetidoCompra { get; set; }
    
        public decimal ValorBaseCalculoICMSSTRetidoCompra { get; set; }
    
        public decimal ValorBaseCalculoICMSSTInventario { get; set; }
    
        public decimal PercentualAliquotaICMSSTRetidoCompra { get; set; }
    
        public Nullable<decimal> ValorBaseCalculoFCPSTRetidoCompra { get; set; }
    
        public Nullable<decimal> PercentualAliquotaFCPSTRetidoCompra { get; set; }
    
        public Nullable<decimal> ValorFCPSTRetidoCompra { get; set; }

        public decimal Quantidade { get; set; }

        public DateTime DataEmissao { get; set; }

    }
}
