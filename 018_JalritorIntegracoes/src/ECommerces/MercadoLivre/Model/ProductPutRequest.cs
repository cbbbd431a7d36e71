/*
 * Small listing-change body: text, id, status and a deleted marker, all as strings.
 */
namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class ProductPutRequest
    {
        public string plain_text { get; set; }
        public string id { get; set; }
        public string status { get; set; }
        public string deleted { get; set; }
    }
}
