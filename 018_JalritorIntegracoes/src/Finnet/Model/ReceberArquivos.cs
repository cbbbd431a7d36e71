/*
 * SOAP envelope root for the download call; Transfer.Receber adds the file name.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.Finnet.Model
{
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class ReceberArquivos
    {
        public FinnetBody.ReceberArquivosBody Body { get; set; }
    }
}
