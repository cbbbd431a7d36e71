using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model.ImageDeleteRequest
{
    /// <summary>
    /// The image removal call: the product and the image's path in the store's media folder.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "urn:Magento")]
    [XmlRoot(Namespace = "urn:Magento", IsNullable = false)]
    public class catalogProductAttributeMediaRemove
    {
        [XmlElement(Namespace = "")]
        public string sessionId { get; set; }

        [XmlElement(Namespace = "")]
        public string product { get; set; }

        [XmlElement(Namespace = "")]
        public string file { get; set; }
    }
}
