/*
 * Maps the SOAP login reply for XmlSerializer: Envelope and Body in the envelope namespace,
 * loginResponse in urn:Magento and loginReturn unqualified, so the session id is read as
 * Body.loginResponse.loginReturn.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model.LoginResponse
{
    /// <summary>
    /// The login reply; loginReturn is the session id the later calls send.
    /// </summary>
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
        public loginResponse loginResponse { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "urn:Magento")]
    public class loginResponse
    {
        /// <summary>
        /// Stays null when the element is missing, leaving the caller no session id to send.
        /// </summary>
        [XmlElement(Namespace = "")]
        public string loginReturn { get; set; }
    }
}
