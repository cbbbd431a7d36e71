/*
 * Maps SPC's product-detail reply. A product element, in the SPC namespace, holds an unqualified
 * code, name, and lists of parameters, optional inputs and returned inputs. Every list item
 * carries its data as attributes.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Model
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
                /// The product code is read as ushort. A value above 65535 or below 0 makes
                /// deserialization fail.
                /// </summary>
                [XmlElement(Namespace = "")]
                public ushort codigo;
                [XmlElement(Namespace = "")]
                public string nome;

                /// <summary>
                /// XmlElement on an array maps repeated parametro elements with no wrapper element
                /// around them. The same holds for the two input arrays below.
                /// </summary>
                [XmlElement("parametro", Namespace = "")]
                public Parametro[] parametros;

                [XmlElement("insumo-opcional", Namespace = "")]
                public insumoOpcional[] insumosOpcionais;

                [XmlElement("insumo-retorno", Namespace = "")]
                public insumoRetorno[] insumosRetorno;

                /// <summary>
                /// Each parameter has a name and a required flag, both read from attributes.
                /// </summary>
                public class Parametro
                {
                    [XmlAttribute]
                    public string nome { get; set; }
                    [XmlAttribute]
                    public bool obrigatorio { get; set; }
                }

                /// <summary>
                /// One optional input: name, numeric code and optional flag.
                /// </summary>
                public class insumoOpcional
                {
                    [XmlAttribute]
                    public string nome { get; set; }
                    [XmlAttribute]
                    public int codigo { get; set; }
                    [XmlAttribute]
                    public bool opcional { get; set; }
                }
                
                /// <summary>
                /// One returned input, with the same attribute shape as an optional input.
                /// </summary>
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
