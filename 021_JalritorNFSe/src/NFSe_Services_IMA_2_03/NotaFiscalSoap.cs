// Client of the provider's NotaFiscal web service (wsdl.exe style), as its Transmissao calls it: the URL and the
// client certificate are set by the caller; each operation sends its request document and returns the answer document.
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.NFSe_Services_IMA_2_03
{
    [WebServiceBinding(Name = "NotaFiscalSoap", Namespace = "http://nfse.abrasf.org.br")]
    public partial class NotaFiscalSoap : SoapHttpClientProtocol
    {
        /// <summary>
        /// The first argument is the SOAPAction header. Wrapped style puts the GerarNfseEnvio
        /// element inside a GerarNfse element in the request namespace. Literal use serializes the
        /// document exactly as the types' XmlSerializer attributes describe it.
        /// </summary>
        [SoapDocumentMethod("http://nfse.abrasf.org.br/GerarNfse", RequestNamespace = "http://nfse.abrasf.org.br", ResponseNamespace = "http://nfse.abrasf.org.br", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("GerarNfseResposta")]
        public GerarNfseResponseGerarNfseResposta GerarNfse([XmlElement("GerarNfseEnvio")] GerarNfseGerarNfseEnvio GerarNfseEnvio)
        {
            // Invoke blocks until the answer arrives over the client's Url. A SOAP fault surfaces
            // as a SoapException, and an HTTP failure as a WebException.
            object[] results = this.Invoke("GerarNfse", new object[] { GerarNfseEnvio });
            // Element 0 of the result array is the return value, read from the GerarNfseResposta
            // element that the return attribute names.
            return ((GerarNfseResponseGerarNfseResposta)(results[0]));
        }

        [SoapDocumentMethod("http://nfse.abrasf.org.br/ConsultarLoteRps", RequestNamespace = "http://nfse.abrasf.org.br", ResponseNamespace = "http://nfse.abrasf.org.br", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("ConsultarLoteRpsResposta")]
        public ConsultarLoteRpsResponseConsultarLoteRpsResposta ConsultarLoteRps([XmlElement("ConsultarLoteRpsEnvio")] ConsultarLoteRpsConsultarLoteRpsEnvio ConsultarLoteRpsEnvio)
        {
            // Same call pattern as GerarNfse. The body is wrapped in a ConsultarLoteRps element.
            object[] results = this.Invoke("ConsultarLoteRps", new object[] { ConsultarLoteRpsEnvio });
            return ((ConsultarLoteRpsResponseConsultarLoteRpsResposta)(results[0]));
        }

        /// <summary>
        /// The wrapper is named ConsultarNfsePorRps, but the parameter element is
        /// ConsultarNfseRpsEnvio and the answer element is ConsultarNfseRpsResposta. Both element
        /// names must match the service's for the request to be understood and the answer to be
        /// read.
        /// </summary>
        [SoapDocumentMethod("http://nfse.abrasf.org.br/ConsultarNfsePorRps", RequestNamespace = "http://nfse.abrasf.org.br", ResponseNamespace = "http://nfse.abrasf.org.br", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("ConsultarNfseRpsResposta")]
        public ConsultarNfsePorRpsResponseConsultarNfseRpsResposta ConsultarNfsePorRps([XmlElement("ConsultarNfseRpsEnvio")] ConsultarNfsePorRpsConsultarNfseRpsEnvio ConsultarNfseRpsEnvio)
        {
            object[] results = this.Invoke("ConsultarNfsePorRps", new object[] { ConsultarNfseRpsEnvio });
            return ((ConsultarNfsePorRpsResponseConsultarNfseRpsResposta)(results[0]));
        }

        [SoapDocumentMethod("http://nfse.abrasf.org.br/CancelarNfse", RequestNamespace = "http://nfse.abrasf.org.br", ResponseNamespace = "http://nfse.abrasf.org.br", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("CancelarNfseResposta")]
        public CancelarNfseResponseCancelarNfseResposta CancelarNfse([XmlElement("CancelarNfseEnvio")] CancelarNfseCancelarNfseEnvio CancelarNfseEnvio)
        {
            // The CancelarNfseEnvio element carries the signed Pedido. The answer comes back as a
            // CancelarNfseResposta element.
            object[] results = this.Invoke("CancelarNfse", new object[] { CancelarNfseEnvio });
            return ((CancelarNfseResponseCancelarNfseResposta)(results[0]));
        }
    }
}
