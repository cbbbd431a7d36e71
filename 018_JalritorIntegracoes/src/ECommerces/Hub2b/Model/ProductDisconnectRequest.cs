/*
 * Body item for disconnectsku, naming the source SKU to unlink.
 */
namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class ProductDisconnectRequest
    {
        public string sourcesku { get; set; }
    }
}
