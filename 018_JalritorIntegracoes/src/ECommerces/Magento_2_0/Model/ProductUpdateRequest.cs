using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// The product update call: the store's product id and the fields to change, with the same
    /// product data as creation.
    /// </summary>
    public class ProductUpdateRequest : ProductCreateRequest
    {
        [XmlType(AnonymousType = true, Namespace = "urn:Magento")]
        [XmlRoot(Namespace = "urn:Magento", IsNullable = false)]
        public class catalogProductUpdate
        {
            [XmlElement(Namespace = "")]
            public string sessionId { get; set; }

            [XmlElement(Namespace = "")]
            public int product { get; set; }

            [XmlElement(Namespace = "")]
            public catalogProductCreateEntity productData { get; set; } = new catalogProductCreateEntity();
        }
    }
}
