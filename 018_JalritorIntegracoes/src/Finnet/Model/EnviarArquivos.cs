/*
 * SOAP envelope root for the send call, serialized by Transfer.Enviar.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.Finnet.Model
{
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class EnviarArquivos
    {
        public FinnetBody.EnviarArquivosBody Body { get; set; }
    }
}
