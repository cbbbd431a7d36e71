/*
 * Reply to setsku and disconnectsku; a non-blank error makes Produto throw with that text.
 */
using Newtonsoft.Json.Converters;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class ProductResponse
    {
        public string error { get; set; }
        public string data { get; set; }
    }
}
