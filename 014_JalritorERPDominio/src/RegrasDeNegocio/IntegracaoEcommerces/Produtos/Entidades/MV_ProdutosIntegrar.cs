// A product with its link to the store, its prices, stock and the data the stores ask for.
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    /// <summary>
    /// Filled by ConsultaProdutosIntegrar.Consultar. It leaves Excluir, EstoqueMinimo,
    /// TempoReposicao, CodigoGradeIntegracao, CodigoMarcaMagaZord, CodUnidadeMedida and Garantia at
    /// their defaults.
    /// </summary>
    public class MV_ProdutosIntegrar
    {
        public int Cod { get; set; }
        public int CodProdutosGrupos { get; set; }
        public string Nome { get; set; }
        public string DescricaoEcommerce { get; set; }
        public string Referencia { get; set; }
        public string Texto { get; set; }
        public string TextoProdutosECommerce { get; set; }
        public string PalavrasChaves { get; set; }
        public string UrlVideoProdutosECommerce { get; set; }
        public bool Ativo { get; set; }
        public bool Excluir { get; set; }
        /// <summary>
        /// Sum of the balances from the store's stock query for this product, or 0 when there are
        /// none.
        /// </summary>
        public decimal Disponivel { get; set; }
        public decimal EstoqueMinimo { get; set; }
        public int TempoReposicao { get; set; }
        public decimal? QuantidadeProdutosEmbalagem { get; set; }
        /// <summary>
        /// Price of the store's price type for the store's company, or 0 when there is no such row.
        /// PrecoPromocao uses the store's promotion type in the same way.
        /// </summary>
        public decimal Preco { get; set; }
        public decimal PrecoPromocao { get; set; }
        /// <summary>
        /// The prices of the store's price tables (their code on the store).
        /// </summary>
        public List<MV_ProdutosPrecosIntegrar> ProdutosPrecos { get; set; } = new List<MV_ProdutosPrecosIntegrar>();
        public string CodigoBarra { get; set; }
        /// <summary>
        /// Gross weight if set, otherwise the net weight, otherwise 0.
        /// </summary>
        public decimal Peso { get; set; }
        public decimal Largura { get; set; }
        public decimal Altura { get; set; }
        public decimal Comprimento { get; set; }
        /// <summary>
        /// 0 when the product has no link to the store. The link's texts and integration codes
        /// below are then null.
        /// </summary>
        public int CodProdutosEcommerce { get; set; }
        public string CodigoProdutoIntegracao { get; set; }
        /// <summary>
        /// Number of grade types of the product's grade when ControlarGrade is 1, otherwise 0.
        /// </summary>
        public int QuantidadeVariantes { get; set; }
        public int CodigoGradeIntegracao { get; set; }
        public string Marca { get; set; }
        public int CodigoMarcaMagaZord { get; set; }
        public string CodigoCategoriasIntegracao { get; set; }
        public string CodigoCategoriasIntegracaoAdicionais { get; set; }
        public string TipoAnuncioIntegracao { get; set; }
        public string JsonAtributosCategoria { get; set; }
        public string StatusAnuncioIntegracao { get; set; }
        public int CodUnidadeMedida { get; set; }
        /// <summary>
        /// Both the abbreviation and the description are filled from the product's sales unit.
        /// </summary>
        public string SiglaUnidadeMedida { get; set; }
        public string DescricaoUnidadeMedida { get; set; }
        public string NCM { get; set; }
        public string CEST { get; set; }
        public string Garantia { get; set; }
        public string Modelo { get; set; }
        public string ItensInclusos { get; set; }
        public TipoGarantiaMercadoLivre? TipoGarantia { get; set; }
        public TipoGarantiaMercadoLivrePeriodo? TipoGarantiaPeriodo { get; set; }
        public int? TempoGarantia { get; set; }
        public bool? IntegrarApenasCatalogos { get; set; }
    }

    /// <summary>
    /// One price of one of the store's own price tables, for the store's company. IntegracaoID is
    /// that table's code on the store.
    /// </summary>
    public class MV_ProdutosPrecosIntegrar
    {
        public string IntegracaoID { get; set; }
        public decimal Preco { get; set; }
    }
}
