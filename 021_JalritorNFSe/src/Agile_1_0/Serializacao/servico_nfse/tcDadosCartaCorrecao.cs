namespace Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcDadosCartaCorrecao {
        
        private string sequenciaField;
        
        private System.DateTime dataHoraField;
        
        private tcCampoCorrigidoCartaCorrecao campoCorrigidoField;
        
        private string conteudoCorrigidoField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string Sequencia {
            get {
                return this.sequenciaField;
            }
            set {
                this.sequenciaField = value;
            }
        }
        
        /// <remarks/>
        public System.DateTime DataHora {
            get {
                return this.dataHoraField;
            }
            set {
                this.dataHoraField = value;
            }
        }
        
        /// <remarks/>
        public tcCampoCorrigidoCartaCorrecao CampoCorrigido {
            get {
                return this.campoCorrigidoField;
            }
            set {
                this.campoCorrigidoField = value;
            }
        }
        
        /// <remarks/>
        public string ConteudoCorrigido {
            get {
                return this.conteudoCorrigidoField;
            }
            set {
                this.conteudoCorrigidoField = value;
            }
        }
    }
}
