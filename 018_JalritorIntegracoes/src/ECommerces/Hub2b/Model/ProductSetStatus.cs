/*
 * Item id, sales channel and an integer status code for a product status request.
 */
using Newtonsoft.Json.Converters;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class ProductSetStatus
    {
        public string itemId { get; set; }
        public int salesChannel { get; set; }
        public int status { get; set; }
    }
}
