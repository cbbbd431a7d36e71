/*
 * Groups the nested attribute and variation shapes that ProductPostRequest, ProductResponse and
 * Body use for their attribute and variation lists.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class CategoryAttributes
    {
        internal class Attribute
        {
            public string id { get; set; }
            public string name { get; set; }
            public string value_id { get; set; }
            public string value_name { get; set; }
            /// <summary>
            /// Carries a number and unit pair, both as strings.
            /// </summary>
            public ValueStruct value_struct { get; set; }
        }

        internal class Variation
        {
            public Variation()
            {
                // The lists start empty rather than null, so a Variation built in code can be
                // added to at once, and serializes its three arrays as [] unless a caller nulls
                // them.
                attribute_combinations = new List<AttributeCombination>();
                attributes = new List<AttributeCombination>();
                picture_ids = new List<string>();
            }

            public string id { get; set; }
            public int? available_quantity { get; set; }
            public decimal? price { get; set; }
            public List<string> picture_ids { get; set; }
            public List<AttributeCombination> attribute_combinations { get; set; }
            /// <summary>
            /// Reuses AttributeCombination, so each variation attribute holds only id, name and
            /// value_name.
            /// </summary>
            public List<AttributeCombination> attributes { get; set; }
        }

        internal class AttributeCombination
        {
            public string id { get; set; }
            public string name { get; set; }
            public string value_name { get; set; }
        }

        internal class ValueStruct
        {
            public string number { get; set; }
            public string unit { get; set; }
        }
    }
}
