/*
 * SOAP envelope root for the listing call, which carries only the shared credential fields.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.Finnet.Model
{
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class ListarArquivos
    {
        public FinnetBody.ListarArquivosBody Body { get; set; }
    }
}
