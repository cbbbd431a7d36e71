/*
 * XML model serialized with XmlSerializer as a catalogProductDelete request element in the
 * urn:Magento namespace, holding the session, the product and an identifier type.
 */
namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
 
 
    public class VariantDeleteRequest
    {
  
  
        /// <summary>
        /// The root is qualified with urn:Magento, while the Namespace="" on each member writes the
        /// child elements unqualified.
        /// </summary>
        [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="urn:Magento")]
        [System.SerializableAttribute()]
        [System.ComponentModel.DesignerCategoryAttribute("code")]
        [System.Xml.Serialization.XmlRootAttribute(Namespace="urn:Magento", IsNullable=false)]
        public class catalogProductDelete {
            
            private string sessionIdField;
            
            private int productField;
            
            private object identifierTypeField;
            
            private string encodingStyleField;
            
            [System.Xml.Serialization.XmlElementAttribute(Namespace="")]
            public string sessionId {
                get {
                    return this.sessionIdField;
                }
                set {
                    this.sessionIdField = value;
                }
            }
            
            /// <summary>
            /// As an int this element is always written, as 0 when never set.
            /// </summary>
            [System.Xml.Serialization.XmlElementAttribute(Namespace="")]
            public int product {
                get {
                    return this.productField;
                }
                set {
                    this.productField = value;
                }
            }
            
            /// <summary>
            /// Typed as object: XmlSerializer leaves the element out while it is null.
            /// </summary>
            [System.Xml.Serialization.XmlElementAttribute(Namespace="")]
            public object identifierType {
                get {
                    return this.identifierTypeField;
                }
                set {
                    this.identifierTypeField = value;
                }
            }
            
            /// <summary>
            /// Written as an attribute on the root, qualified with the SOAP envelope namespace;
            /// left out while null.
            /// </summary>
            [System.Xml.Serialization.XmlAttributeAttribute(Form=System.Xml.Schema.XmlSchemaForm.Qualified, Namespace="http://schemas.xmlsoap.org/soap/envelope/")]
            public string encodingStyle {
                get {
                    return this.encodingStyleField;
                }
                set {
                    this.encodingStyleField = value;
                }
            }
        }
    }
}
