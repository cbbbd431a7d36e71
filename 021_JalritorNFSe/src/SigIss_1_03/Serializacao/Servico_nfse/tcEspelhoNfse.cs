/*
 * Maps the invoice mirror that a note response can carry to XmlSerializer shapes in the v1_03r2
 * namespace. tcEspelhoNfse wraps one tcNfse with two hash strings and a query timestamp. tcNfse in
 * turn holds identification, substitution and data parts. No element here sets its own namespace,
 * so each one takes the v1_03r2 namespace of its type.
 */
namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://iss.londrina.pr.gov.br/nfse/xmlschema/v1_03r2")]
    public class tcEspelhoNfse {
        
        private string versaoSchemaField;
        
        public tcEspelhoNfse() {
            this.versaoSchemaField = "1.03";
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Nfse")]
        public tcNfse Nfse {
            get;
            set;
        }
        
        /// <summary>
        /// NfseHash and ConsultaHash are carried as plain strings, and nothing here computes or
        /// checks them.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="NfseHash")]
        public string NfseHash {
            get;
            set;
        }
        
        /// <summary>
        /// DateTime members here have no Specified companion, so they are always written as
        /// xs:dateTime. One that was never set goes out as DateTime.MinValue.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="DataConsulta")]
        public System.DateTime DataConsulta {
            get;
            set;
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ConsultaHash")]
        public string ConsultaHash {
            get;
            set;
        }
        
        /// <summary>
        /// XmlSerializer leaves out the VersaoSchema attribute when its value equals the
        /// DefaultValue 1.03. It also leaves it out when the value is null, which is where the
        /// auto-property starts.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="VersaoSchema")]
        [System.ComponentModel.DefaultValueAttribute("1.03")]
        public string VersaoSchema {
            get;
            set;
        }
    }
    
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://iss.londrina.pr.gov.br/nfse/xmlschema/v1_03r2")]
    public class tcNfse {
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="IdentificacaoNfse")]
        public tcIdentificacaoNfse IdentificacaoNfse {
            get;
            set;
        }
        
        /// <summary>
        /// Null reference members such as SubstituicaoNfse are left out on write, and they stay
        /// null when the element is absent on read.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="SubstituicaoNfse")]
        public tcSubstituicaoNfse SubstituicaoNfse {
            get;
            set;
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="DadosNfse")]
        public tcDadosNfse DadosNfse {
            get;
            set;
        }
    }
    
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://iss.londrina.pr.gov.br/nfse/xmlschema/v1_03r2")]
    public class tcIdentificacaoNfse {
        
        /// <summary>
        /// Numero and StatusNfse are plain ints, so each is always serialized, as 0 when never set.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Numero")]
        public int Numero {
            get;
            set;
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CodigoVerificacao")]
        public string CodigoVerificacao {
            get;
            set;
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="LinkImpressao")]
        public string LinkImpressao {
            get;
            set;
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="DataEmissao")]
        public System.DateTime DataEmissao {
            get;
            set;
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Competencia")]
        public System.DateTime Competencia {
            get;
            set;
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="StatusNfse")]
        public int StatusNfse {
            get;
            set;
        }
    }
}
