/*
 * SOAP envelope root for the confirm call; its Body wraps the request as
 * webservice.ConfirmarArquivos.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.Finnet.Model
{
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class ConfirmarArquivos
    {
        public FinnetBody.ConfirmarArquivosBody Body { get; set; }
    }
}
