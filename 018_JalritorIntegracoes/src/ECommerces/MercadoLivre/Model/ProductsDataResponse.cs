/*
 * One entry of a multi-listing read: an int code paired with a Body that holds the listing's
 * title, category, price, sold quantity, attributes, variations and catalog flag.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class ProductsDataResponse
    {
        public int code { get; set; }
        public Body body { get; set; }
    }

    internal class Body
    {
        public Body()
        {
            variations = new List<CategoryAttributes.Variation>();
        }

        public string id { get; set; }
        public string title { get; set; }
        /// <summary>
        /// Typed object, so any JSON value deserializes here.
        /// </summary>
        public object subtitle { get; set; }
        public string category_id { get; set; }
        public string listing_type_id { get; set; }
        public string seller_custom_field { get; set; }
        public string status { get; set; }
        public int sold_quantity { get; set; }
        public decimal price { get; set; }
        /// <summary>
        /// Unlike variations, this has no initializer, so it stays null when the key is absent.
        /// </summary>
        public List<CategoryAttributes.Attribute> attributes { get; set; }
        public bool catalog_listing { get; set; }
        public List<CategoryAttributes.Variation> variations { get; set; }
    }
}
