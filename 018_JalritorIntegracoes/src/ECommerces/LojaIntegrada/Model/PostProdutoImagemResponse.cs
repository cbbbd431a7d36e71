/*
 * Request and reply for an image upload through Imagem.Post. Post fills every request field and
 * reads only id from the reply, storing it as the image's integration code.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    public class PostProdutoImagemResponse
    {
        public string caminho { get; set; }

        public int id { get; set; }

        public string imagem_url { get; set; }

        public string mime { get; set; }

        public string produto { get; set; }

        public bool principal { get; set; }

        public int posicao { get; set; }
        
        public string resource_uri { get; set; }
    }

    public class PostProdutoImagemRequest
    {
        public string imagem_url { get; set; }

        /// <summary>
        /// Set to a path ending in the product's integration id, for example "/api/v1/produto/123".
        /// </summary>
        public string produto { get; set; }

        public bool principal { get; set; }

        public int posicao { get; set; }

        public string mime { get; set; }
    }
}
