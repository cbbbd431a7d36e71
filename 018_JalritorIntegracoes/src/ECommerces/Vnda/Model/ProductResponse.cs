/*
 * Holds only the numeric product id from a product reply.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class ProductResponse
    {
        public int id { get; set; }
    }
}
