/*
 * SOAP envelope mapping used by SPCHelper to read a fault's code and message from an error
 * response.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Model
{
    [XmlRoot(ElementName = "Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class Envelope
    {
        [XmlElement(ElementName = "Body", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
        public Body Body { get; set; }
    }

    public class Body
    {
        /// <summary>
        /// Fault is null when the Body holds no Fault element.
        /// </summary>
        [XmlElement(ElementName = "Fault", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
        public Fault Fault { get; set; }
    }

    public class Fault
    {
        /// <summary>
        /// Both fault children are matched unqualified, with no namespace.
        /// </summary>
        [XmlElement(ElementName = "faultcode", Namespace = "")]
        public string faultcode { get; set; }
        [XmlElement(ElementName = "faultstring", Namespace = "")]
        public string faultstring { get; set; }
    }
}
