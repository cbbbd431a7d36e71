/*
 * Plain data holder pairing an e-commerce, a product and a grade type with an integration catalog
 * code and a product description.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Catalogos.Entidades
{
    public class MV_CatalogosAssociar
    {
        public int CodECommerces { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosGradeTipo { get; set; }
        public string CodigoCatalogoIntegracao { get; set; }
        public string DescricaoProdutoECommerce { get; set; }
    }
}
