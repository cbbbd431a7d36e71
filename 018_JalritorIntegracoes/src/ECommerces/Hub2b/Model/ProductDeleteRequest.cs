/*
 * Pairs an item id with a numeric sales channel.
 */
namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    internal class ProductDeleteRequest
    {
        public string itemId { get; set; }
        public int salesChannel { get; set; }
    }
}
