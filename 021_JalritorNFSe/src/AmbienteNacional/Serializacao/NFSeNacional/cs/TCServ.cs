namespace Jalritor.NFS_e.AmbienteNacional.Serializacao.NFSeNacional.cs {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCServ {
        
        private TCLocPrest locPrestField;
        
        private TCCServ cServField;
        
        private TCComExterior comExtField;
        
        private TCLocacaoSublocacao lsadppuField;
        
        private TCInfoObra obraField;
        
        private TCAtvEvento atvEventoField;
        
        private TCExploracaoRodoviaria explRodField;
        
        private TCInfoCompl infoComplField;
        
        /// <remarks/>
        public TCLocPrest locPrest {
            get {
                return this.locPrestField;
            }
            set {
                this.locPrestField = value;
            }
        }
        
        /// <remarks/>
        public TCCServ cServ {
            get {
                return this.cServField;
            }
            set {
                this.cServField = value;
            }
        }
        
        /// <remarks/>
        public TCComExterior comExt {
            get {
                return this.comExtField;
            }
            set {
                this.comExtField = value;
            }
        }
        
        /// <remarks/>
        public TCLocacaoSublocacao lsadppu {
            get {
                return this.lsadppuField;
            }
            set {
                this.lsadppuField = value;
            }
        }
        
        /// <remarks/>
        public TCInfoObra obra {
            get {
                return this.obraField;
            }
            set {
                this.obraField = value;
            }
        }
        
        /// <remarks/>
        public TCAtvEvento atvEvento {
            get {
                return this.atvEventoField;
            }
            set {
                this.atvEventoField = value;
            }
        }
        
        /// <remarks/>
        public TCExploracaoRodoviaria explRod {
            get {
                return this.explRodField;
            }
            set {
                this.explRodField = value;
            }
        }
        
        /// <remarks/>
        public TCInfoCompl infoCompl {
            get {
                return this.infoComplField;
            }
            set {
                this.infoComplField = value;
            }
        }
    }
}
