namespace Jalritor.NFS_e.AmbienteNacional.Serializacao.NFSeNacional.cs {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCCServ {
        
        private string cTribNacField;
        
        private string cTribMunField;
        
        private string xDescServField;
        
        private string cNBSField;
        
        private string cIntContribField;
        
        /// <remarks/>
        public string cTribNac {
            get {
                return this.cTribNacField;
            }
            set {
                this.cTribNacField = value;
            }
        }
        
        /// <remarks/>
        public string cTribMun {
            get {
                return this.cTribMunField;
            }
            set {
                this.cTribMunField = value;
            }
        }
        
        /// <remarks/>
        public string xDescServ {
            get {
                return this.xDescServField;
            }
            set {
                this.xDescServField = value;
            }
        }
        
        /// <remarks/>
        public string cNBS {
            get {
                return this.cNBSField;
            }
            set {
                this.cNBSField = value;
            }
        }
        
        /// <remarks/>
        public string cIntContrib {
            get {
                return this.cIntContribField;
            }
            set {
                this.cIntContribField = value;
            }
        }
    }
}
