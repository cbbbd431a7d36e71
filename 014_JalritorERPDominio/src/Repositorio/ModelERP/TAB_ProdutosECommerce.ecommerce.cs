// Members of TAB_ProdutosECommerce (a product's link to a store) that the store integrations read and
// write; the map leaves them to EF's conventions (a column of the same name).
using System;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosECommerce
    {
        /// <summary>
        /// The product's code on the store, and the variant's when the store keeps a single one on
        /// the product.
        /// </summary>
        public string CodigoProdutoIntegracao { get; set; }
        public string CodigoVarianteIntegracao { get; set; }
        public DateTime? DataIntegracao { get; set; }
        public string UrlVideo { get; set; }
        public string PalavrasChaves { get; set; }
        public string CodigoCategoriasIntegracaoAdicionais { get; set; }
        public string Modelo { get; set; }
        public string ItensInclusos { get; set; }
        public TipoGarantiaMercadoLivre? TipoGarantia { get; set; }
        public TipoGarantiaMercadoLivrePeriodo? TipoGarantiaPeriodo { get; set; }
        public int? TempoGarantia { get; set; }
        public bool? IntegrarApenasCatalogos { get; set; }
    }
}
