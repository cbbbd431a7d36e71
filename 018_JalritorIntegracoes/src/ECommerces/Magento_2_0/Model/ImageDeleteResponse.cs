/*
 * Maps the SOAP reply of an image removal for XmlSerializer, with the envelope namespace on the
 * outer elements and urn:Magento on the reply element.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// The image removal reply; result tells whether the store removed it.
    /// </summary>
    public class ImageDeleteResponse
    {
        [XmlType(AnonymousType = true, Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
        [XmlRoot(Namespace = "http://schemas.xmlsoap.org/soap/envelope/", IsNullable = false)]
        public class Envelope
        {
            public EnvelopeBody Body { get; set; }
        }

        [XmlType(AnonymousType = true, Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
        public class EnvelopeBody
        {
            [XmlElement(Namespace = "urn:Magento")]
            public Resultado catalogProductAttributeMediaRemoveResponse { get; set; }
        }

        [XmlType(AnonymousType = true, Namespace = "urn:Magento")]
        public class Resultado
        {
            /// <summary>
            /// Read as an xsd:boolean, so true, false, 1 and 0 are accepted; a missing result
            /// element leaves false, which reads the same as a refusal.
            /// </summary>
            [XmlElement(Namespace = "")]
            public bool result { get; set; }
        }
    }
}
