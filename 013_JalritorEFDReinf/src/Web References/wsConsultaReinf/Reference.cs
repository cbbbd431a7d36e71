// Web service client of the EFD-Reinf queries (ConsultasReinf.svc, SOAP 1.1), with only the
// members the code calls.
namespace Jalritor.EFDReinf.wsConsultaReinf
{
    [System.Web.Services.WebServiceBindingAttribute(Name = "ConsultasReinf", Namespace = "http://sped.fazenda.gov.br/")]
    public partial class ConsultasReinf : System.Web.Services.Protocols.SoapHttpClientProtocol
    {
        /// <summary>Result of the R-2099 closing of the period sent under the given protocol.</summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sped.fazenda.gov.br/ConsultasReinf/ConsultaResultadoFechamento2099",
            RequestNamespace = "http://sped.fazenda.gov.br/", ResponseNamespace = "http://sped.fazenda.gov.br/",
            Use = System.Web.Services.Description.SoapBindingUse.Literal,
            ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode ConsultaResultadoFechamento2099(byte tipoInscricaoContribuinte, string numeroInscricaoContribuinte, string numeroProtocoloFechamento)
        {
            object[] results = this.Invoke("ConsultaResultadoFechamento2099", new object[] { tipoInscricaoContribuinte, numeroInscricaoContribuinte, numeroProtocoloFechamento });
            return (System.Xml.XmlNode)results[0];
        }
    }
}
