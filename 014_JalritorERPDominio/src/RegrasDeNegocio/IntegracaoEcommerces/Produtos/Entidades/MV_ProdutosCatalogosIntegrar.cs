namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    /// <summary>
    /// A catalog entry of a product linked to a store.
    /// </summary>
    public class MV_ProdutosCatalogosIntegrar
    {
        public int CodProdutos { get; set; }
        public string CodigoCatalogoIntegracao { get; set; }
        public int? CodProdutosGradeTipo { get; set; }
    }
}
