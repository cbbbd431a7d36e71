/*
 * Variant id, sku and name; RetornaProdutos turns id into a string.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class VariantResponse
    {
        public int id { get; set; }
        public string sku { get; set; }
        public string name { get; set; }
    }
}
