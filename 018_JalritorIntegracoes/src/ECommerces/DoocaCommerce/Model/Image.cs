/*
 * An image entry with its platform id and its source text.
 */
namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Model
{
    class Image
    {
        public int id { get; set; }
        public string src { get; set; }
    }
}
