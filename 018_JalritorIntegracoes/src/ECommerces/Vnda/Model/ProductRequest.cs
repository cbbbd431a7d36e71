/*
 * Product payload whose property names match its lower-case JSON keys.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class ProductRequest
    {
        public string name { get; set; }
        public string description { get; set; }
        public bool active { get; set; }
        public string reference { get; set; }
    }
}
