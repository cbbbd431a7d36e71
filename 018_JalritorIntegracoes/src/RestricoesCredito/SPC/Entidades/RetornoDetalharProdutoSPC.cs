/*
 * Deserialization target for the SPC product-detail response: a product code, a name, and three
 * lists describing parameters, optional inputs and returned inputs. Envelope and Body are in the
 * SOAP namespace, produto is in the SPC namespace, and its children are unqualified. List entries
 * carry their data as attributes.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Entidades
{
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class RetornoDetalharProdutoSPC
    {
        [XmlElement("Body", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
        public RetornoDetalharProdutoBody Body { get; set; }

        [XmlRoot("Body", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
        public class RetornoDetalharProdutoBody
        {
            [XmlElement(Namespace = "http://webservice.consulta.spcjava.spcbrasil.org/")]
            public Produto produto { get; set; }

            public class Produto
            {
                /// <summary>
                /// Stored as ushort, so a code outside 0 to 65535 makes deserialization fail.
                /// </summary>
                [XmlElement(Namespace = "")]
                public ushort codigo;

                [XmlElement(Namespace = "")]
                public string nome;

                /// <summary>
                /// XmlElement on an array maps each repeated parametro element directly under
                /// produto, with no wrapping list element.
                /// </summary>
                [XmlElement("parametro", Namespace = "")]
                public Parametro[] parametros;

                [XmlElement("insumo-opcional", Namespace = "")]
                public insumoOpcional[] insumosOpcionais;

                [XmlElement("insumo-retorno", Namespace = "")]
                public insumoRetorno[] insumosRetorno;

                public class Parametro
                {
                    [XmlAttribute]
                    public string nome { get; set; }

                    /// <summary>
                    /// Expects XML boolean text such as true, false, 1 or 0, and any other text
                    /// makes deserialization throw.
                    /// </summary>
                    [XmlAttribute]
                    public bool obrigatorio { get; set; }
                }

                public class insumoOpcional
                {
                    [XmlAttribute]
                    public string nome { get; set; }

                    [XmlAttribute]
                    public int codigo { get; set; }

                    [XmlAttribute]
                    public bool opcional { get; set; }
                }

                public class insumoRetorno
                {
                    [XmlAttribute]
                    public string nome { get; set; }

                    [XmlAttribute]
                    public int codigo { get; set; }

                    [XmlAttribute]
                    public bool opcional { get; set; }
                }
            }
        }
    }
}
