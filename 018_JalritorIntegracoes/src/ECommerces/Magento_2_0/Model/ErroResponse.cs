/*
 * XmlSerializer model of a SOAP fault reply: an Envelope root in the SOAP envelope namespace holds
 * a Body, which holds a Fault carrying faultcode and faultstring. The three classes are nested in
 * ErroResponse and link only through their properties. Deserializing a reply into Envelope gives
 * the code and message through Body.Fault; when the reply has no Fault element, Fault stays null.
 */
namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model {
    using System.Xml.Serialization;

    public class ErroResponse {

        [System.SerializableAttribute()]
        [System.ComponentModel.DesignerCategoryAttribute("code")]
        [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://schemas.xmlsoap.org/soap/envelope/")]
        [System.Xml.Serialization.XmlRootAttribute("Envelope", Namespace="http://schemas.xmlsoap.org/soap/envelope/", IsNullable=false)]
        public class Envelope {
        
            private EnvelopeBody bodyField;
        
            public EnvelopeBody Body {
                get {
                    return this.bodyField;
                }
                set {
                    this.bodyField = value;
                }
            }
        }

        [System.SerializableAttribute()]
        [System.ComponentModel.DesignerCategoryAttribute("code")]
        [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://schemas.xmlsoap.org/soap/envelope/")]
        public class EnvelopeBody {
            
            private EnvelopeBodyFault faultField;
            
            public EnvelopeBodyFault Fault {
                get {
                    return this.faultField;
                }
                set {
                    this.faultField = value;
                }
            }
        }

        [System.SerializableAttribute()]
        [System.ComponentModel.DesignerCategoryAttribute("code")]
        [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://schemas.xmlsoap.org/soap/envelope/")]
        public class EnvelopeBodyFault
        {            
            private string faultcodeField;
            
            private string faultstringField;
            
            /// <summary>
            /// faultcode and faultstring bind only as unqualified elements in the empty namespace,
            /// unlike Envelope, Body and Fault, which sit in the SOAP envelope namespace.
            /// </summary>
            [System.Xml.Serialization.XmlElementAttribute(Namespace="")]
            public string faultcode {
                get {
                    return this.faultcodeField;
                }
                set {
                    this.faultcodeField = value;
                }
            }
            
            [System.Xml.Serialization.XmlElementAttribute(Namespace="")]
            public string faultstring {
                get {
                    return this.faultstringField;
                }
                set {
                    this.faultstringField = value;
                }
            }
        }
    }
}
