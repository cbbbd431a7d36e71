using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model.LoginRequest
{
    /// <summary>
    /// The login call: API user and key, under the urn:Magento root with unqualified children.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "urn:Magento")]
    [XmlRoot(Namespace = "urn:Magento", IsNullable = false)]
    public class login
    {
        [XmlElement(Namespace = "")]
        public string username { get; set; }

        [XmlElement(Namespace = "")]
        public string apiKey { get; set; }
    }
}
