namespace Jalritor.NFS_e.AmbienteNacional.Serializacao.NFSeNacional.cs {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCExploracaoRodoviaria {
        
        private TSCategVeic categVeicField;
        
        private string nEixosField;
        
        private TSRodagem rodagemField;
        
        private string sentidoField;
        
        private string placaField;
        
        private string codAcessoPedField;
        
        private string codContratoField;
        
        /// <remarks/>
        public TSCategVeic categVeic {
            get {
                return this.categVeicField;
            }
            set {
                this.categVeicField = value;
            }
        }
        
        /// <remarks/>
        public string nEixos {
            get {
                return this.nEixosField;
            }
            set {
                this.nEixosField = value;
            }
        }
        
        /// <remarks/>
        public TSRodagem rodagem {
            get {
                return this.rodagemField;
            }
            set {
                this.rodagemField = value;
            }
        }
        
        /// <remarks/>
        public string sentido {
            get {
                return this.sentidoField;
            }
            set {
                this.sentidoField = value;
            }
        }
        
        /// <remarks/>
        public string placa {
            get {
                return this.placaField;
            }
            set {
                this.placaField = value;
            }
        }
        
        /// <remarks/>
        public string codAcessoPed {
            get {
                return this.codAcessoPedField;
            }
            set {
                this.codAcessoPedField = value;
            }
        }
        
        /// <remarks/>
        public string codContrato {
            get {
                return this.codContratoField;
            }
            set {
                this.codContratoField = value;
            }
        }
    }
}
