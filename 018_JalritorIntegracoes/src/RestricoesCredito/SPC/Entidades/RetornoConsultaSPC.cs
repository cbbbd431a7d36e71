/*
 * Deserialization target for the SPC query response. Envelope and Body are in the SOAP namespace,
 * resultado is in the SPC namespace, and everything below it is unqualified. The result carries a
 * restriction flag as an attribute plus two optional score blocks, and each block holds one detail
 * element whose values arrive as attributes. Callers read Body.resultado, then a score block, then
 * its detail.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Entidades
{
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
                /// Read from an attribute on resultado, so the field stays false when the attribute
                /// is missing.
                /// </summary>
                [XmlAttribute]
                public bool restricao;

                /// <summary>
                /// Left null when the response omits this element, so callers must check it before
                /// reading the detail.
                /// </summary>
                [XmlElement("score-cadastro-positivo", Namespace = "")]
                public SpcScoreCadastroPositivo scoreCadastroPositivo;

                [XmlElement("spc-score-12-meses", Namespace = "")]
                public SpcScore12Meses spcScore12Meses;

                public class SpcScoreCadastroPositivo
                {
                    [XmlElement("detalhe-score-cadastro-positivo", Namespace = "")]
                    public DetalhesCadastroPositivo detalhesCadastroPositivo { get; set; }

                    public class DetalhesCadastroPositivo
                    {
                        [XmlAttribute("indice-risco-credito-score")]
                        public string indiceRiscoCreditoScore { get; set; }

                        /// <summary>
                        /// Parsed as an integer, so a non-numeric attribute value makes
                        /// XmlSerializer throw rather than yield zero.
                        /// </summary>
                        [XmlAttribute]
                        public int score { get; set; }
                }
            }

                public class SpcScore12Meses
                {
                    [XmlElement("detalhe-spc-score-12-meses", Namespace = "")]
                    public DetalhesSpcScore12Meses detalhesSpcScore12Meses { get; set; }

                public class DetalhesSpcScore12Meses
                {
                    [XmlAttribute("mesagem-interpretativa-score")]
                    public string mesagemInterpretativaScore { get; set; }
                    
                    [XmlAttribute]
                    public int score { get; set; }

                    [XmlAttribute]
                    public string classe { get; set; }
                }
                
            }
        }
    }
  }
}
