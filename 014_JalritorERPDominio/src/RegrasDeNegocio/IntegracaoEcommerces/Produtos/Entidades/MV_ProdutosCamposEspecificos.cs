namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    /// <summary>
    /// The store-specific fields of a product's link to a store: its categories, ad type and the
    /// category attributes as JSON.
    /// </summary>
    public class MV_ProdutosCamposEspecificos
    {
        public string CodigoCategoriasIntegracao { get; set; }
        public string TipoAnuncioIntegracao { get; set; }
        public string JsonAtributosCategoria { get; set; }
    }
}
