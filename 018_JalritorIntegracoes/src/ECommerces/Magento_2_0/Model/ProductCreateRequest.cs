using System.Collections.Generic;
using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// The product creation call: type, attribute set, sku and the product's data. The nested
    /// objects are created with it, so callers fill their fields directly.
    /// </summary>
    public class ProductCreateRequest
    {
        [XmlType(AnonymousType = true, Namespace = "urn:Magento")]
        [XmlRoot(Namespace = "urn:Magento", IsNullable = false)]
        public class catalogProductCreate
        {
            [XmlElement(Namespace = "")]
            public string sessionId { get; set; }

            [XmlElement(Namespace = "")]
            public string type { get; set; }

            /// <summary>
            /// Attribute set of the new product: the store's default set (4).
            /// </summary>
            [XmlElement(Namespace = "")]
            public string set { get; set; } = "4";

            [XmlElement(Namespace = "")]
            public string sku { get; set; }

            [XmlElement(Namespace = "")]
            public catalogProductCreateEntity productData { get; set; } = new catalogProductCreateEntity();
        }

        /// <summary>
        /// The product's fields; those left null are not written, so the store keeps its value.
        /// </summary>
        [XmlType(Namespace = "")]
        public class catalogProductCreateEntity
        {
            public string name { get; set; }
            public string description { get; set; }
            public string short_description { get; set; }
            public string weight { get; set; }
            public string status { get; set; }
            public string visibility { get; set; }
            public string price { get; set; }
            public string special_price { get; set; }
            [XmlArrayItem("item")]
            public string[] associated_skus { get; set; }
            public catalogInventoryStockItemUpdateEntity stock_data { get; set; } = new catalogInventoryStockItemUpdateEntity();
            public productAdditional_attributes additional_attributes { get; set; } = new productAdditional_attributes();
        }

        [XmlType(Namespace = "")]
        public class catalogInventoryStockItemUpdateEntity
        {
            public string qty { get; set; }
            public string is_in_stock { get; set; }
            public string use_config_manage_stock { get; set; }
        }

        /// <summary>
        /// Attributes beyond the standard fields, as key/value pairs.
        /// </summary>
        [XmlType(Namespace = "")]
        public class productAdditional_attributes
        {
            [XmlArrayItem("item")]
            public List<associativeEntity> single_data { get; set; } = new List<associativeEntity>();

            [XmlType(Namespace = "")]
            public class associativeEntity
            {
                public string key { get; set; }
                public string value { get; set; }
            }
        }
    }
}
