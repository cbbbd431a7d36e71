using System;

using System.Xml.Serialization;

namespace Jalritor.NFS_e.Infisc_1_1.Serializacao.servico_nfse {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public partial class retornoSolicitacaoInutilizacao {
        
        private string numeroSolicitacaoField;
        
        private string cnpjContribuinteField;
        
        private System.DateTime dataRetornoSolicitacaoField;
        
        private string horaRetornoSolicitacaoField;
        
        private string mensagemField;
        
        private inutilizado[] protocolosInutilizacaoField;
        
        private SignatureType signatureField;
        
        private string versaoField;
        
        public retornoSolicitacaoInutilizacao() {
            this.versaoField = "1.0";
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="positiveInteger")]
        public string numeroSolicitacao {
            get {
                return this.numeroSolicitacaoField;
            }
            set {
                this.numeroSolicitacaoField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string cnpjContribuinte {
            get {
                return this.cnpjContribuinteField;
            }
            set {
                this.cnpjContribuinteField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime dataRetornoSolicitacao {
            get {
                return this.dataRetornoSolicitacaoField;
            }
            set {
                this.dataRetornoSolicitacaoField = value;
            }
        }
        
        /// <remarks/>
        public string horaRetornoSolicitacao {
            get {
                return this.horaRetornoSolicitacaoField;
            }
            set {
                this.horaRetornoSolicitacaoField = value;
            }
        }
        
        /// <remarks/>
        public string mensagem {
            get {
                return this.mensagemField;
            }
            set {
                this.mensagemField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("inutilizado", IsNullable=false)]
        public inutilizado[] protocolosInutilizacao {
            get {
                return this.protocolosInutilizacaoField;
            }
            set {
                this.protocolosInutilizacaoField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature {
            get {
                return this.signatureField;
            }
            set {
                this.signatureField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao {
            get {
                return this.versaoField;
            }
            set {
                this.versaoField = value;
            }
        }
    }
}
