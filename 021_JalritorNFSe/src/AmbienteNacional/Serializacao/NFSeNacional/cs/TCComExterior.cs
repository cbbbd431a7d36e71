namespace Jalritor.NFS_e.AmbienteNacional.Serializacao.NFSeNacional.cs {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCComExterior {
        
        private TSModoPrestacao mdPrestacaoField;
        
        private TSVincPrest vincPrestField;
        
        private string tpMoedaField;
        
        private string vServMoedaField;
        
        private TSMecAFComExPrest mecAFComexPField;
        
        private TSMecAFComExToma mecAFComexTField;
        
        private TSMovTempBens movTempBensField;
        
        private string nDIField;
        
        private string nREField;
        
        private TSEnvMDIC mdicField;
        
        /// <remarks/>
        public TSModoPrestacao mdPrestacao {
            get {
                return this.mdPrestacaoField;
            }
            set {
                this.mdPrestacaoField = value;
            }
        }
        
        /// <remarks/>
        public TSVincPrest vincPrest {
            get {
                return this.vincPrestField;
            }
            set {
                this.vincPrestField = value;
            }
        }
        
        /// <remarks/>
        public string tpMoeda {
            get {
                return this.tpMoedaField;
            }
            set {
                this.tpMoedaField = value;
            }
        }
        
        /// <remarks/>
        public string vServMoeda {
            get {
                return this.vServMoedaField;
            }
            set {
                this.vServMoedaField = value;
            }
        }
        
        /// <remarks/>
        public TSMecAFComExPrest mecAFComexP {
            get {
                return this.mecAFComexPField;
            }
            set {
                this.mecAFComexPField = value;
            }
        }
        
        /// <remarks/>
        public TSMecAFComExToma mecAFComexT {
            get {
                return this.mecAFComexTField;
            }
            set {
                this.mecAFComexTField = value;
            }
        }
        
        /// <remarks/>
        public TSMovTempBens movTempBens {
            get {
                return this.movTempBensField;
            }
            set {
                this.movTempBensField = value;
            }
        }
        
        /// <remarks/>
        public string nDI {
            get {
                return this.nDIField;
            }
            set {
                this.nDIField = value;
            }
        }
        
        /// <remarks/>
        public string nRE {
            get {
                return this.nREField;
            }
            set {
                this.nREField = value;
            }
        }
        
        /// <remarks/>
        public TSEnvMDIC mdic {
            get {
                return this.mdicField;
            }
            set {
                this.mdicField = value;
            }
        }
    }
}
