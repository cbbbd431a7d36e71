using System.Collections.Generic;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Model
{
    /// <summary>
    /// Request body for creating or updating a product; amounts and sizes go as text with a dot,
    /// active as "1"/"0". Variations go only when some were added (creation), so an update leaves
    /// the store's variations as they are.
    /// </summary>
    class Product
    {
        public string name { get; set; }
        public string active { get; set; }
        public string description { get; set; }
        public string short_description { get; set; }
        public string price { get; set; }
        public string price_compare { get; set; }
        public string weight { get; set; }
        public string height { get; set; }
        public string width { get; set; }
        public string depth { get; set; }
        public List<Variation> variations { get; set; } = new List<Variation>();

        public bool ShouldSerializevariations()
        {
            return variations != null && variations.Count > 0;
        }
    }

    /// <summary>
    /// A grade (attribute) as sent to the store (name, active) and as read back with its values.
    /// </summary>
    class Attribute
    {
        public string name { get; set; }
        public bool active { get; set; }
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<ValueAttribute> values { get; set; }
    }

    /// <summary>
    /// The store's answer to a grade sent: its identifier there.
    /// </summary>
    class AttributeResponse
    {
        public int id { get; set; }
        public string name { get; set; }
        public bool active { get; set; }
    }

    /// <summary>
    /// One value of a grade, tied to it by attribute_id; id is the store's and is left out of a
    /// body while still unknown.
    /// </summary>
    class ValueAttribute
    {
        [JsonProperty(DefaultValueHandling = DefaultValueHandling.Ignore)]
        public int id { get; set; }
        public int attribute_id { get; set; }
        public string name { get; set; }
        public bool active { get; set; }
    }
}
