// SOAP client of the provider's ABRASF service (wsdl.exe style): each operation sends an input
// (header and signed layout XML) and answers an output holding the provider's XML.
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.NFSe_Services_Asten_2_02
{
    [WebServiceBinding(Name = "INfseserviceSoapBinding", Namespace = "http://nfse.abrasf.org.br")]
    public partial class INfseservice : SoapHttpClientProtocol
    {
        /// <summary>
        /// Bare parameter style makes the input object itself the body element, named
        /// RecepcionarLoteRpsSincronoRequest in the ABRASF namespace. The reply is read back from
        /// RecepcionarLoteRpsSincronoResponse.
        /// </summary>
        [SoapDocumentMethod("http://nfse.abrasf.org.br/RecepcionarLoteRpsSincrono", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("RecepcionarLoteRpsSincronoResponse", Namespace = "http://nfse.abrasf.org.br")]
        public output RecepcionarLoteRpsSincrono([XmlElement("RecepcionarLoteRpsSincronoRequest", Namespace = "http://nfse.abrasf.org.br")] input RecepcionarLoteRpsSincronoRequest)
        {
            // Invoke finds the method by this name, serializes the request with the attributes
            // above and posts it. A SOAP fault is raised as a SoapException instead of being
            // returned.
            object[] results = Invoke("RecepcionarLoteRpsSincrono", new object[] { RecepcionarLoteRpsSincronoRequest });
            // The single return value sits at index 0 of the results array and is cast to output.
            return (output)results[0];
        }

        /// <summary>
        /// Follows the same pattern as RecepcionarLoteRpsSincrono; only the operation name, action
        /// and element names change.
        /// </summary>
        [SoapDocumentMethod("http://nfse.abrasf.org.br/ConsultarLoteRps", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("ConsultarLoteRpsResponse", Namespace = "http://nfse.abrasf.org.br")]
        public output ConsultarLoteRps([XmlElement("ConsultarLoteRpsRequest", Namespace = "http://nfse.abrasf.org.br")] input ConsultarLoteRpsRequest)
        {
            object[] results = Invoke("ConsultarLoteRps", new object[] { ConsultarLoteRpsRequest });
            return (output)results[0];
        }

        [SoapDocumentMethod("http://nfse.abrasf.org.br/ConsultarNfsePorRps", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("ConsultarNfsePorRpsResponse", Namespace = "http://nfse.abrasf.org.br")]
        public output ConsultarNfsePorRps([XmlElement("ConsultarNfsePorRpsRequest", Namespace = "http://nfse.abrasf.org.br")] input ConsultarNfsePorRpsRequest)
        {
            object[] results = Invoke("ConsultarNfsePorRps", new object[] { ConsultarNfsePorRpsRequest });
            return (output)results[0];
        }

        [SoapDocumentMethod("http://nfse.abrasf.org.br/CancelarNfse", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("CancelarNfseResponse", Namespace = "http://nfse.abrasf.org.br")]
        public output CancelarNfse([XmlElement("CancelarNfseRequest", Namespace = "http://nfse.abrasf.org.br")] input CancelarNfseRequest)
        {
            object[] results = Invoke("CancelarNfse", new object[] { CancelarNfseRequest });
            return (output)results[0];
        }

    }

    [XmlType(Namespace = "http://nfse.abrasf.org.br")]
    public partial class input
    {
        /// <summary>
        /// The Unqualified form writes this child without the ABRASF namespace, even though its
        /// parent element is qualified.
        /// </summary>
        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string nfseCabecMsg { get; set; }

        /// <summary>
        /// The layout XML is carried as a string, so it is escaped as text inside nfseDadosMsg
        /// rather than nested as elements.
        /// </summary>
        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string nfseDadosMsg { get; set; }
    }

    [XmlType(Namespace = "http://nfse.abrasf.org.br")]
    public partial class output
    {
        /// <summary>
        /// The provider's answer arrives as XML text in this string and needs a separate parse to
        /// reach its fields.
        /// </summary>
        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string outputXML { get; set; }
    }
}
