namespace Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEventoR4Consulta {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class ReinfEvtRetCons {
        
        private ReinfEvtRetConsIdeEvento ideEventoField;
        
        private ReinfEvtRetConsIdeContri ideContriField;
        
        private ReinfEvtRetConsIdeRecRetorno ideRecRetornoField;
        
        private ReinfEvtRetConsInfoRecEv infoRecEvField;
        
        private ReinfEvtRetConsInfoCR_CNR infoCR_CNRField;
        
        private ReinfEvtRetConsInfoTotalCR infoTotalCRField;
        
        private string idField;
        
        /// <remarks/>
        public ReinfEvtRetConsIdeEvento ideEvento {
            get {
                return this.ideEventoField;
            }
            set {
                this.ideEventoField = value;
            }
        }
        
        /// <remarks/>
        public ReinfEvtRetConsIdeContri ideContri {
            get {
                return this.ideContriField;
            }
            set {
                this.ideContriField = value;
            }
        }
        
        /// <remarks/>
        public ReinfEvtRetConsIdeRecRetorno ideRecRetorno {
            get {
                return this.ideRecRetornoField;
            }
            set {
                this.ideRecRetornoField = value;
            }
        }
        
        /// <remarks/>
        public ReinfEvtRetConsInfoRecEv infoRecEv {
            get {
                return this.infoRecEvField;
            }
            set {
                this.infoRecEvField = value;
            }
        }
        
        /// <remarks/>
        public ReinfEvtRetConsInfoCR_CNR infoCR_CNR {
            get {
                return this.infoCR_CNRField;
            }
            set {
                this.infoCR_CNRField = value;
            }
        }
        
        /// <remarks/>
        public ReinfEvtRetConsInfoTotalCR infoTotalCR {
            get {
                return this.infoTotalCRField;
            }
            set {
                this.infoTotalCRField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="ID")]
        public string id {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }
    }
}
