/*
 * A child SKU linked to its parentSKU, with its own name and specifications.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class Variation
    {
        public string sku { get; set; }
        public string parentSKU { get; set; }
        public string name { get; set; }
        public List<Specification> specifications { get; set; }
    }
}
