/*
 * Wraps a single product code in a SOAP envelope, with codigo-produto placed directly in Body
 * under the SPC namespace. The XmlRoot on the nested body type applies only if that type is
 * serialized as a root itself.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Entidades
{
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class DetalharProdutoSPC
    {
        public DetalharProdutoBody Body { get; set; }

        [XmlRoot("Body", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
        public class DetalharProdutoBody
        {
            [XmlElement("codigo-produto", Namespace = "http://webservice.consulta.spcjava.spcbrasil.org/")]

            public int CodigoProduto { get; set; }
        };
    };
}
