/*
 * Body for creating a product image: product id, Base64 data and display order.
 */
namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class ImagemRequest
    {
        public int produto_id { get; set; }
        public string imagem_base64 { get; set; }
        public int ordem { get; set; }
    }
}
