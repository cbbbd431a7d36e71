namespace Jalritor.NFS_e.AmbienteNacional.Serializacao.NFSeNacional.cs {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCLocPrest {
        
        private string cLocPrestacaoField;
        
        private string cPaisPrestacaoField;
        
        private TSOpConsumServ opConsumServField;
        
        private bool opConsumServFieldSpecified;
        
        /// <remarks/>
        public string cLocPrestacao {
            get {
                return this.cLocPrestacaoField;
            }
            set {
                this.cLocPrestacaoField = value;
            }
        }
        
        /// <remarks/>
        public string cPaisPrestacao {
            get {
                return this.cPaisPrestacaoField;
            }
            set {
                this.cPaisPrestacaoField = value;
            }
        }
        
        /// <remarks/>
        public TSOpConsumServ opConsumServ {
            get {
                return this.opConsumServField;
            }
            set {
                this.opConsumServField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool opConsumServSpecified {
            get {
                return this.opConsumServFieldSpecified;
            }
            set {
                this.opConsumServFieldSpecified = value;
            }
        }
    }
}
