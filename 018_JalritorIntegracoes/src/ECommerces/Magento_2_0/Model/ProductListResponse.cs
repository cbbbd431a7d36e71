/*
 * Element names here carry no namespace, so only XML already stripped of its namespaces fits these
 * classes.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// The product list reply once RemoveTagsProdutos has taken its namespaces and types out: one
    /// item per product under storeView.
    /// </summary>
    public class ProductListResponse
    {
        [XmlRoot(ElementName = "Envelope")]
        public class Envelope
        {
            [XmlElement(ElementName = "Body")]
            public Body Body { get; set; }
        }

        public class Body
        {
            [XmlElement(ElementName = "catalogProductListResponse")]
            public catalogProductListResponse catalogProductListResponse { get; set; }
        }

        public class catalogProductListResponse
        {
            /// <summary>
            /// Starts as an empty list that XmlSerializer fills with one entry per item element, so
            /// a reply with no storeView gives an empty list rather than null.
            /// </summary>
            [XmlArrayItem("item")]
            public List<catalogProductEntity> storeView { get; set; } = new List<catalogProductEntity>();
        }

        public class catalogProductEntity
        {
            /// <summary>
            /// The product id is kept as text, as it comes in the reply.
            /// </summary>
            public string product_id { get; set; }
            public string sku { get; set; }
            public string name { get; set; }
            public string set { get; set; }
            public string type { get; set; }
        }
    }
}
