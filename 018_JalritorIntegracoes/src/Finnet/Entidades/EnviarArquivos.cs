/*
 * Builds the Finnet send-files SOAP envelope for XmlSerializer, with Envelope in the SOAP
 * namespace and the ArquivoBase payload as an unqualified webservice.EnviarArquivosRequest element
 * inside Body.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.Finnet.Entidades
{
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class EnviarArquivos
    {
        public FinnetBody Body { get; set; }

        public class FinnetBody
        {
            [XmlElement("webservice.EnviarArquivosRequest", Namespace = "")]
            public ArquivoBase webserviceEnviarArquivosRequest { get; set; }
        }
    }

    
}
