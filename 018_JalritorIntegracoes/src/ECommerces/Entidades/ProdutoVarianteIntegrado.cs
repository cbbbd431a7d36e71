/*
 * A variant read back from an integrated e-commerce: integration code, SKU, description and values
 * text.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class ProdutoVarianteIntegrado
    {
        public string CodigoVarianteIntegracao { get; set; }
        public string SKU { get; set; }
        public string Descricao { get; set; }

        public string Valores { get; set; }
    }
}
