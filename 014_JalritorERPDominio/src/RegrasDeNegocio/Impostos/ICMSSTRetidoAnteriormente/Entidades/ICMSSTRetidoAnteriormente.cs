/*
 * Holds one note item's record of ICMS ST retained earlier. It keeps the base, value and rate
 * retained at purchase, the current ST base, value and percentage, and unit value, quantity and
 * internal rate. It also has matching FCP ST fields.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.ICMSSTRetidoAnteriormente.Entidades
{
    using System;
    
    
    public class ICMSSTRetidoAnteriormente
    {
    
        public int CodEmpresas { get; set; }
    
        public int CodNotasItens { get; set; }
    
        public int CodProdutos { get; set; }
    
        public string CST { get; set; }
    
        public System.DateTime DataEmissao { get; set; }
    
        public decimal BaseCalculoICMSubstituicaoRetidoCompra { get; set; }
    
        public decimal ValorSubstituicaoTributariaRetidoCompra { get; set; }
    
        public decimal PercentualAliquotaSubstituicaoTributariaRetidoCompra { get; set; }
    
        public decimal BaseCalculoICMSubstituicao { get; set; }
    
        public decimal ValorSubstituicaoTributaria { get; set; }
    
        public decimal PercentualSubstituicaoTributaria { get; set; }
    
        /// <summary>
        /// Nullable, while the other ICMS ST purchase amounts are plain decimals that default to
        /// zero.
        /// </summary>
        public Nullable<decimal> ValorICMSRetidoCompra { get; set; }
    
        public decimal ValorUnitario { get; set; }
    
        public decimal Quantidade { get; set; }
    
        public decimal PercentualAliquotaInterna { get; set; }
    
        /// <summary>
        /// All six FCP ST values are nullable, so a missing figure stays distinct from zero.
        /// </summary>
        public decimal? BaseCalculoFCPSTRetidoCompra { get; set; }
    
        public decimal? PercentualAliquotaFCPSTRetidoCompra { get; set; }
    
        public decimal? ValorFCPSTRetidoCompra { get; set; }
    
        public decimal? BaseCalculoFCPST { get; set; }
    
        public decimal? PercentualAliquotaFCPST { get; set; }
    
        public decimal? ValorFCPST { get; set; }
    
        /// <summary>
        /// Explicit parameterless constructor with an empty body. Every property keeps its default
        /// value until it is set.
        /// </summary>
        public ICMSSTRetidoAnteriormente()
        {
            
        }
    }
}
