// A product's link to a store as GravarProdutos records it. Editar false adds the link, true changes
// the link of Cod.
using System;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto.Entidades
{
    /// <summary>
    /// GravarProdutos.Gravar copies every field below onto TAB_ProdutosECommerce as given, nulls
    /// included, so an edit that leaves a field null clears the stored value instead of keeping it.
    /// </summary>
    public class MV_ProdutosECommerce
    {
        /// <summary>
        /// Read only when Editar is true, to find the row to change; a code with no row makes
        /// Gravar throw.
        /// </summary>
        public int Cod { get; set; }
        public bool Editar { get; set; }
        public bool Excluir { get; set; }
        public int CodProdutos { get; set; }
        public int CodECommerce { get; set; }
        public string Descricao { get; set; }
        public string Texto { get; set; }
        public string PalavrasChaves { get; set; }
        public string UrlVideo { get; set; }
        /// <summary>
        /// Unlike a variant's DataIntegracao, which GravarVariantes keeps when null, a null here
        /// overwrites the stored date.
        /// </summary>
        public DateTime? DataIntegracao { get; set; }
        public string ErroIntegracao { get; set; }
        public int? CodECommerceCategorias { get; set; }
        public int? CodCategoriaEcommerce { get; set; }
        public int? CodDestaque { get; set; }
        public int? CodECommerceDestaquesPortal { get; set; }
        public string CodigoProdutoIntegracao { get; set; }
        public string CodigoVarianteIntegracao { get; set; }
        public string CodigoCategoriasIntegracao { get; set; }
        public string CodigoCategoriasIntegracaoAdicionais { get; set; }
        /// <summary>
        /// AlterarStatusAnuncioIntegracao can change this status alone, without rewriting the rest
        /// of the link.
        /// </summary>
        public string StatusAnuncioIntegracao { get; set; }
        public string TipoAnuncioIntegracao { get; set; }
        public string JsonAtributosCategoria { get; set; }
        public string Modelo { get; set; }
        public string ItensInclusos { get; set; }
        public TipoGarantiaMercadoLivre? TipoGarantia { get; set; }
        public TipoGarantiaMercadoLivrePeriodo? TipoGarantiaPeriodo { get; set; }
        public int? TempoGarantia { get; set; }
        /// <summary>
        /// Written to the row's IntegrarApenasCatalogos.
        /// </summary>
        public bool? integrarApenasCatalogos { get; set; }
    }
}
