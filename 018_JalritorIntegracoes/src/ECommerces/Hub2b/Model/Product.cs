/*
 * Product body that MontaJsonIntegrarProduto sends to setsku. Every value except warrantyMonths
 * and the lists is a string, so numbers are sent exactly as formatted there.
 */
using Newtonsoft.Json.Converters;
using Newtonsoft.Json;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class Product
    {
        public string sku { get; set; }
        public string stock { get; set; }
        public string weightKg { get; set; }
        public string name { get; set; }
        public string description { get; set; }
        public string brand { get; set; }
        public string height_m { get; set; }
        public string width_m { get; set; }
        public string length_m { get; set; }
        public string priceBase { get; set; }
        public string priceSale { get; set; }
        public string ean13 { get; set; }
        public string ncm { get; set; }
        /// <summary>
        /// Nullable so that a warranty of zero or less stays null and can be omitted from the JSON.
        /// </summary>
        public int? warrantyMonths { get; set; }
        public string categoryCode { get; set; }
        public List<Image> images { get; set; }
        public List<Specification> specifications { get; set; }
    }

    class Image
    {
        public string url { get; set; }
    }
}
