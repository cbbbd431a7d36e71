namespace Jalritor.NFS_e.AmbienteNacional.Serializacao.NFSeNacional.cs {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCRegTrib {
        
        private TSOpSimpNac opSimpNacField;
        
        private TSRegimeApuracaoSimpNac regApTribSNField;
        
        private bool regApTribSNFieldSpecified;
        
        private TSRegEspTrib regEspTribField;
        
        /// <remarks/>
        public TSOpSimpNac opSimpNac {
            get {
                return this.opSimpNacField;
            }
            set {
                this.opSimpNacField = value;
            }
        }
        
        /// <remarks/>
        public TSRegimeApuracaoSimpNac regApTribSN {
            get {
                return this.regApTribSNField;
            }
            set {
                this.regApTribSNField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool regApTribSNSpecified {
            get {
                return this.regApTribSNFieldSpecified;
            }
            set {
                this.regApTribSNFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public TSRegEspTrib regEspTrib {
            get {
                return this.regEspTribField;
            }
            set {
                this.regEspTribField = value;
            }
        }
    }
}
