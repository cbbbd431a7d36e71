/*
 * Holds the fields of an error reply as strings: error, error_description and data.
 */
using Newtonsoft.Json.Converters;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class Erro
    {
        public string error_description { get; set; }
        public string error { get; set; }

        public string data { get; set; }
    }
}
