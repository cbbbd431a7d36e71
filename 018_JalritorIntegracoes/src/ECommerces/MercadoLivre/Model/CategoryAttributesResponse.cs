/*
 * One attribute of a category as the marketplace returns it: value type, requirement and variation
 * flags, allowed units and allowed values.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class CategoryAttributesResponse
    {
        /// <summary>
        /// These start non-null, so a reply that lacks these keys still gives empty lists and
        /// all-false flags.
        /// </summary>
        public CategoryAttributesResponse()
        {
            tags = new Tags();
            allowed_units = new List<AllowedUnit>();
            values = new List<Value>();
        }

        public string id { get; set; }
        public string name { get; set; }
        public string value_type { get; set; }
        public Tags tags { get; set; }
        public List<AllowedUnit> allowed_units { get; set; }
        public List<Value> values { get; set; }
    }

    /// <summary>
    /// Each flag stays false unless the reply sets it.
    /// </summary>
    internal class Tags
    {
        public bool catalog_required { get; set; }
        public bool required { get; set; }
        public bool new_required { get; set; }
        public bool conditional_required { get; set; }
        public bool multivalued { get; set; }
        public bool allow_variations { get; set; }
    }

    internal class AllowedUnit
    {
        public string id { get; set; }
        public string name { get; set; }
    }

    internal class Value
    {
        public string id { get; set; }
        public string name { get; set; }
    }
}
