/*
 * Maps the RetornoNota element that the cancel, query and generate responses share, which
 * XmlSerializer reads and writes. Its simple children have no namespace. EspelhoNfse switches to
 * the v1_03r2 namespace, so the nested tcEspelhoNfse tree is parsed there.
 */
namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    
    
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://iss.londrina.pr.gov.br/ws/v1_03")]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="RetornoNota", Namespace="http://iss.londrina.pr.gov.br/ws/v1_03")]
    public class tcRetornoNota {
        
        private int resultadoField;
        
        /// <summary>
        /// XmlSerializer pairs this flag with Resultado by name. When it is false, the Resultado
        /// element is left out on write, and on read it becomes true only if the element was
        /// present.
        /// </summary>
        private bool resultadoFieldSpecified;
        
        private int notaField;
        
        private bool notaFieldSpecified;
        
        private string autenticidadeField;
        
        private string linkImpressaoField;
        
        private tcEspelhoNfse espelhoNfseField;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Resultado", Namespace="")]
        public int Resultado {
            get {
                return this.resultadoField;
            }
            set {
                this.resultadoField = value;
            }
        }
        
        /// <summary>
        /// Check this before trusting Resultado. A response without the element leaves Resultado at
        /// 0 and this flag at false, so 0 alone cannot tell an absent value from a zero.
        /// </summary>
        public bool ResultadoSpecified {
            get {
                return this.resultadoFieldSpecified;
            }
            set {
                this.resultadoFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Nota", Namespace="")]
        public int Nota {
            get {
                return this.notaField;
            }
            set {
                this.notaField = value;
            }
        }
        
        /// <summary>
        /// Works the same way as ResultadoSpecified, but for Nota. Setting Nota without also
        /// setting this to true means Nota is not written.
        /// </summary>
        public bool NotaSpecified {
            get {
                return this.notaFieldSpecified;
            }
            set {
                this.notaFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="autenticidade", Namespace="")]
        public string autenticidade {
            get {
                return this.autenticidadeField;
            }
            set {
                this.autenticidadeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="LinkImpressao", Namespace="")]
        public string LinkImpressao {
            get {
                return this.linkImpressaoField;
            }
            set {
                this.linkImpressaoField = value;
            }
        }
        
        /// <summary>
        /// Unlike the sibling elements, this one is in the v1_03r2 namespace. A response that puts
        /// EspelhoNfse in any other namespace leaves this property null.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="EspelhoNfse", Namespace="http://iss.londrina.pr.gov.br/nfse/xmlschema/v1_03r2")]
        public tcEspelhoNfse EspelhoNfse {
            get {
                return this.espelhoNfseField;
            }
            set {
                this.espelhoNfseField = value;
            }
        }
    }
}
