/*
 * Builds the Finnet list-files SOAP envelope for XmlSerializer, with Envelope in the SOAP
 * namespace and the ArquivoBase payload as an unqualified webservice.ListarArquivosRequest element
 * inside Body.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.Finnet.Entidades
{
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class ListarArquivos
    {
        public FinnetBody Body { get; set; }

        public class FinnetBody
        {
            [XmlElement("webservice.ListarArquivosRequest", Namespace = "")]
            public ArquivoBase webserviceListarArquivosRequest { get; set; }
        }
    }
}
