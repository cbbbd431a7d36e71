namespace Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.agili.com.br/nfse_v_1.00.xsd")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.agili.com.br/nfse_v_1.00.xsd", IsNullable=false)]
    public partial class ConsultarRequerimentoCancelamentoResposta {
        
        private string unidadeGestoraField;
        
        private tcSituacaoRequerimentoCancelamento situacaoRequerimentoCancelamentoField;
        
        private ListaMensagemRetorno itemField;
        
        /// <remarks/>
        public string UnidadeGestora {
            get {
                return this.unidadeGestoraField;
            }
            set {
                this.unidadeGestoraField = value;
            }
        }
        
        /// <remarks/>
        public tcSituacaoRequerimentoCancelamento SituacaoRequerimentoCancelamento {
            get {
                return this.situacaoRequerimentoCancelamentoField;
            }
            set {
                this.situacaoRequerimentoCancelamentoField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ListaMensagemRetorno")]
        public ListaMensagemRetorno Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }
    }
}
