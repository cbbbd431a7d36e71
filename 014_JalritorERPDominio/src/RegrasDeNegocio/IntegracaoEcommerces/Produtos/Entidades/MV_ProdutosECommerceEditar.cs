// The fields of a product's link to a store that the user edits; the warranty kinds come as the ids
// of their enums.
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    public class MV_ProdutosECommerceEditar
    {
        public int Cod { get; set; }
        public int CodECommerce { get; set; }
        public string Descricao { get; set; }
        public string Texto { get; set; }
        public string PalavrasChaves { get; set; }
        public string UrlVideo { get; set; }
        public int? CodECommerceCategorias { get; set; }
        public int? CodCategoriaEcommerce { get; set; }
        public int? CodDestaque { get; set; }
        public int? CodECommerceDestaquesPortal { get; set; }
        public string CodigoCategoriasIntegracao { get; set; }
        public string CodigoCategoriasIntegracaoAdicionais { get; set; }
        public string Modelo { get; set; }
        public string ItensInclusos { get; set; }
        public int TipoGarantia { get; set; }
        public int TipoGarantiaPeriodo { get; set; }
        public int? TempoGarantia { get; set; }
    }
}
