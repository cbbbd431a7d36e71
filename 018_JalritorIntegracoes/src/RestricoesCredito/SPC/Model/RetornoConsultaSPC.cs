using System.Xml.Serialization;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Model
{
    /// <summary>
    /// Maps SPC's consultation reply. The result element, in the SPC namespace, carries a
    /// restriction flag attribute and two optional score blocks. Each block holds a detail element
    /// whose values are attributes. The classes mix public fields and properties, and XmlSerializer
    /// reads both. A missing block leaves its member null, and a missing numeric attribute leaves
    /// 0.
    /// </summary>
    [XmlRoot("Envelope", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
    public class RetornoConsultaSPC
    {
        [XmlElement("Body", Namespace = "http://schemas.xmlsoap.org/soap/envelope/")]
        public RetornoConsultaSPCBody Body { get; set; }

        public class RetornoConsultaSPCBody
        {
            [XmlElement(Namespace = "http://webservice.consulta.spcjava.spcbrasil.org/")]
            public Resultado resultado { get; set; }

            public class Resultado
            {
                /// <summary>
                /// restricao is read from an attribute with the same name on the result element. It
                /// stays false if that attribute is absent.
                /// </summary>
                [XmlAttribute]
                public bool restricao;

                /// <summary>
                /// scoreCadastroPositivo stays null when the reply has no score-cadastro-positivo
                /// element.
                /// </summary>
                [XmlElement("score-cadastro-positivo", Namespace = "")]
                public SpcScoreCadastroPositivo scoreCadastroPositivo;

                /// <summary>
                /// spcScore12Meses stays null when the reply has no spc-score-12-meses element.
                /// </summary>
                [XmlElement("spc-score-12-meses", Namespace = "")]
                public SpcScore12Meses spcScore12Meses;

                public class SpcScoreCadastroPositivo
                {
                    /// <summary>
                    /// The detail element is matched unqualified, as a direct child of its score
                    /// block.
                    /// </summary>
                    [XmlElement("detalhe-score-cadastro-positivo", Namespace = "")]
                    public DetalhesCadastroPositivo detalhesCadastroPositivo { get; set; }

                    public class DetalhesCadastroPositivo
                    {
                        /// <summary>
                        /// The hyphenated attribute name is mapped onto a camel-case property, and
                        /// the index is kept as text.
                        /// </summary>
                        [XmlAttribute("indice-risco-credito-score")]
                        public string indiceRiscoCreditoScore { get; set; }

                        /// <summary>
                        /// score must parse as an int, or deserialization throws.
                        /// </summary>
                        [XmlAttribute]
                        public int score { get; set; }
                    }
                }

                public class SpcScore12Meses
                {
                    /// <summary>
                    /// The detail element is matched unqualified, as a direct child of the 12-month
                    /// block.
                    /// </summary>
                    [XmlElement("detalhe-spc-score-12-meses", Namespace = "")]
                    public DetalhesSpcScore12Meses detalhesSpcScore12Meses { get; set; }

                    public class DetalhesSpcScore12Meses
                    {
                        /// <summary>
                        /// The attribute name is matched exactly as spelled here; the interpretive
                        /// message is kept as text.
                        /// </summary>
                        [XmlAttribute("mesagem-interpretativa-score")]
                        public string mesagemInterpretativaScore { get; set; }

                        /// <summary>
                        /// The 12-month score is an int attribute and reads as 0 when absent.
                        /// </summary>
                        [XmlAttribute]
                        public int score { get; set; }

                        /// <summary>
                        /// The class value is kept as raw text, with no parsing.
                        /// </summary>
                        [XmlAttribute]
                        public string classe { get; set; }
                    }
                }
            }
        }
    }
}
