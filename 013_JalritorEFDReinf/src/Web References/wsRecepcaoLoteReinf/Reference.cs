// Web service client of the EFD-Reinf lot reception (RecepcaoLoteReinf.svc, SOAP 1.1), with only
// the members the code calls.
namespace Jalritor.EFDReinf.wsRecepcaoLoteReinf
{
    [System.Web.Services.WebServiceBindingAttribute(Name = "RecepcaoLoteReinf", Namespace = "http://sped.fazenda.gov.br/")]
    public partial class RecepcaoLoteReinf : System.Web.Services.Protocols.SoapHttpClientProtocol
    {
        /// <summary>Sends the lot (the envioLoteEventos document) and returns the service's retornoLoteEventos.</summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sped.fazenda.gov.br/RecepcaoLoteReinf/ReceberLoteEventos",
            RequestNamespace = "http://sped.fazenda.gov.br/", ResponseNamespace = "http://sped.fazenda.gov.br/",
            Use = System.Web.Services.Description.SoapBindingUse.Literal,
            ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode ReceberLoteEventos(System.Xml.XmlNode loteEventos)
        {
            object[] results = this.Invoke("ReceberLoteEventos", new object[] { loteEventos });
            return (System.Xml.XmlNode)results[0];
        }
    }
}
