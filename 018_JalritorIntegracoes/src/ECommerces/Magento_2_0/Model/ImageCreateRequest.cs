/*
 * XmlSerializer model of a catalogProductAttributeMediaCreate request, which attaches an image to
 * a product. The root carries the session id, the product identifier, an optional store view and
 * identifier type, and a data block holding the file and its display settings. Constructors create
 * the nested data, its file and an empty types list, so a new request can be filled by plain
 * assignment. The root sits in urn:Magento while its child elements are unqualified. String
 * properties left null are not written by XmlSerializer, so unset optional fields are omitted.
 */
namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model {
    using System.Xml.Serialization;
    using System.Collections.Generic;

    public class ImageCreateRequest {
        
        [System.SerializableAttribute()]
        [System.ComponentModel.DesignerCategoryAttribute("code")]
        [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="urn:Magento")]
        [System.Xml.Serialization.XmlRootAttribute("catalogProductAttributeMediaCreate", Namespace="urn:Magento", IsNullable=false)]
        public class catalogProductAttributeMediaCreate {
            
            private string sessionIdField;
            
            private string productField;
            
            private data dataField;
            
            private string storeViewField;
            
            private string identifierTypeField;
            
            private string encodingStyleField;

            /// <summary>
            /// Creating data here, while data creates file and types in turn, means a caller can
            /// set request.data.file.content right after construction without null checks.
            /// </summary>
            public catalogProductAttributeMediaCreate() {
                this.data = new data();
            }

            [System.Xml.Serialization.XmlElementAttribute(Namespace="")]
            public string sessionId {
                get {
                    return this.sessionIdField;
                }
                set {
                    this.sessionIdField = value;
                }
            }
            
            [System.Xml.Serialization.XmlElementAttribute(Namespace="")]
            public string product {
                get {
                    return this.productField;
                }
                set {
                    this.productField = value;
                }
            }
            
            [System.Xml.Serialization.XmlElementAttribute(Namespace="")]
            public data data {
                get {
                    return this.dataField;
                }
                set {
                    this.dataField = value;
                }
            }
            
            [System.Xml.Serialization.XmlElementAttribute(Namespace="")]
            public string storeView {
                get {
                    return this.storeViewField;
                }
                set {
                    this.storeViewField = value;
                }
            }
            
            [System.Xml.Serialization.XmlElementAttribute(Namespace="")]
            public string identifierType {
                get {
                    return this.identifierTypeField;
                }
                set {
                    this.identifierTypeField = value;
                }
            }
            
            /// <summary>
            /// Written as an attribute on the root element, qualified with the SOAP envelope
            /// namespace, rather than as a child element; when it is null, no attribute is emitted.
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
        
        /// <summary>
        /// Holds the image payload and its display options. Its members carry no XmlElement
        /// attribute, so each is written under its own property name, with label, position,
        /// exclude, remove and existing_file sent as plain strings.
        /// </summary>
        [System.SerializableAttribute()]
        [System.ComponentModel.DesignerCategoryAttribute("code")]
        [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
        [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
        public class data {
            
            private dataFile fileField;
            
            private string labelField;
            
            private string positionField;
            
            private List<string> typesField;
            
            private string excludeField;

            private string removeField;

            private string existing_fileField;


            /// <summary>
            /// types starts as an empty list rather than null, so entries can be added directly.
            /// </summary>
            public data() {
                this.file = new dataFile();
                this.types = new List<string>();
            }

            public dataFile file {
                get {
                    return this.fileField;
                }
                set {
                    this.fileField = value;
                }
            }
            
            public string label {
                get {
                    return this.labelField;
                }
                set {
                    this.labelField = value;
                }
            }
            
            public string position {
                get {
                    return this.positionField;
                }
                set {
                    this.positionField = value;
                }
            }
            
            /// <summary>
            /// Serialized by XmlSerializer as a types element with one string child per entry. A
            /// list holding image and thumbnail yields two string children, and an empty list
            /// yields an empty types element.
            /// </summary>
            public List<string> types {
                get {
                    return this.typesField;
                }
                set {
                    this.typesField = value;
                }
            }
            
            public string exclude {
                get {
                    return this.excludeField;
                }
                set {
                    this.excludeField = value;
                }
            }

            public string remove {
                get {
                    return this.removeField;
                }
                set {
                    this.removeField = value;
                }
            }

            public string existing_file {
                get {
                    return this.existing_fileField;
                }
                set {
                    this.existing_fileField = value;
                }
            }
        }
        
        /// <summary>
        /// Describes the file itself: content, mime and name are passed through as assigned, with
        /// no encoding or checking done in this class.
        /// </summary>
        [System.SerializableAttribute()]
        [System.ComponentModel.DesignerCategoryAttribute("code")]
        [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
        public class dataFile
        {
            
            private string contentField;
            
            private string mimeField;
            
            private string nameField;
            
            public string content {
                get {
                    return this.contentField;
                }
                set {
                    this.contentField = value;
                }
            }
            
            public string mime {
                get {
                    return this.mimeField;
                }
                set {
                    this.mimeField = value;
                }
            }
            
            public string name {
                get {
                    return this.nameField;
                }
                set {
                    this.nameField = value;
                }
            }
        }  
    }
}
