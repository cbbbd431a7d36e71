#pragma warning disable 1591

namespace Jalritor.NFS_e.AmbienteNacional.Serializacao.NFSeNacional.cs {
    
    
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.sped.fazenda.gov.br/nfse")]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class TE101103 {
        
        private TE101103XDesc xDescField;
        
        private TSCodJustAnaliseFiscalCanc cMotivoField;
        
        private string xMotivoField;
        
        public TE101103XDesc xDesc {
            get {
                return this.xDescField;
            }
            set {
                this.xDescField = value;
            }
        }
        
        public TSCodJustAnaliseFiscalCanc cMotivo {
            get {
                return this.cMotivoField;
            }
            set {
                this.cMotivoField = value;
            }
        }
        
        public string xMotivo {
            get {
                return this.xMotivoField;
            }
            set {
                this.xMotivoField = value;
            }
        }
    }
    
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.sped.fazenda.gov.br/nfse")]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class TE105102 {
        
        private TE105102XDesc xDescField;
        
        private TSCodJustSubst cMotivoField;
        
        private string xMotivoField;
        
        private string chSubstitutaField;
        
        public TE105102XDesc xDesc {
            get {
                return this.xDescField;
            }
            set {
                this.xDescField = value;
            }
        }
        
        public TSCodJustSubst cMotivo {
            get {
                return this.cMotivoField;
            }
            set {
                this.cMotivoField = value;
            }
        }
        
        public string xMotivo {
            get {
                return this.xMotivoField;
            }
            set {
                this.xMotivoField = value;
            }
        }
        
        public string chSubstituta {
            get {
                return this.chSubstitutaField;
            }
            set {
                this.chSubstitutaField = value;
            }
        }
    }
}

#pragma warning restore 1591
