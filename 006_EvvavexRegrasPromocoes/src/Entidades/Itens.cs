/*
 * Holds one sale item for the promotion rules: its product, group, brand and price-type codes,
 * quantity and description. It also has nullable unit value, discount, surcharge and rule-code
 * fields that stay null until something sets them.
 */
namespace Evvavex.RegrasPromocoes.Entidades
{
    public class Itens
    {
        public int ChaveRegistro { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosGrupos { get; set; }
        public int CodProdutosMarcas { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public decimal Quantidade { get; set; }
        public string DescricaoProduto { get; set; }
        public int? CodRegrasPromocoes { get; set; }
        public int? CodRegrasPromocoesItemSemSaldo { get; set; }
        public decimal? ValorUnitario { get; set; }
        public decimal? PercentualDesconto { get; set; }
        public decimal? ValorDescontoUnitario { get; set; }
        public decimal? ValorAcrescimoUnitario { get; set; }
        /// <summary>
        /// These three filter codes are internal, so only code in this assembly can read or set
        /// them.
        /// </summary>
        internal int CodProdutosGruposFiltro { get; set; }
        internal int CodProdutosMarcasFiltro { get; set; }
        internal int CodProdutosPrecosTiposFiltro { get; set; }
    }
}
