/*
 * SOAP envelope asking SPC for a product's details by product code.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Model
{
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class DetalharProdutoSPC
    {
        public DetalharProdutoBody Body { get; set; }

        /// <summary>
        /// XmlRoot has an effect only when a type is serialized as the document root. Inside the
        /// envelope, this class is written as the Body property.
        /// </summary>
        [XmlRoot("Body", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
        public class DetalharProdutoBody
        {
            /// <summary>
            /// The code element is written directly under Body, in the SPC web-service namespace.
            /// </summary>
            [XmlElement("codigo-produto", Namespace = "http://webservice.consulta.spcjava.spcbrasil.org/")]
            public int CodigoProduto { get; set; }
        }
    }
}
