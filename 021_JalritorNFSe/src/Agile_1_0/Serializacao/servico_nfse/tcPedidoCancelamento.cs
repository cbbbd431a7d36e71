namespace Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcPedidoCancelamento {
        
        private tcIdentificacaoNfse identificacaoNfseField;
        
        private string codigoCancelamentoField;
        
        private string justificativaCancelamentoField;

        private string versaoField;
        
        /// <remarks/>
        public tcIdentificacaoNfse IdentificacaoNfse {
            get {
                return this.identificacaoNfseField;
            }
            set {
                this.identificacaoNfseField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string CodigoCancelamento {
            get {
                return this.codigoCancelamentoField;
            }
            set {
                this.codigoCancelamentoField = value;
            }
        }
        
        /// <remarks/>
        public string JustificativaCancelamento {
            get {
                return this.justificativaCancelamentoField;
            }
            set {
                this.justificativaCancelamentoField = value;
            }
        }
        
        /// <remarks/>
        public string Versao {
            get {
                return this.versaoField;
            }
            set {
                this.versaoField = value;
            }
        }
    }
}
