/*
 * Variant payload with sku, name, integer stock quantity, decimal price, weight and dimensions,
 * barcode, property1 and property2, all named as their lower-case JSON keys.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class VariantRequest
    {
        public string sku { get; set; }
        public string name { get; set; }
        public int quantity { get; set; }
        public decimal price { get; set; }
        public decimal weight { get; set; }
        public decimal width { get; set; }
        public decimal height { get; set; }
        public decimal length { get; set; }
        public string barcode { get; set; }
        public string property1 { get; set; }
        public string property2 { get; set; }
    }
}
