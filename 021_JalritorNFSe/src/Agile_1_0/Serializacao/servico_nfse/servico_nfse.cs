namespace Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse {
    using System.Xml.Serialization;

    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.agili.com.br/nfse_v_1.00.xsd")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.agili.com.br/nfse_v_1.00.xsd", IsNullable=false)]
    public partial class EnviarLoteRpsEnvio {
        
        private string unidadeGestoraField;
        
        private tcLoteRps loteRpsField;
        
        private string versaoField;

        public string UnidadeGestora {
            get {
                return this.unidadeGestoraField;
            }
            set {
                this.unidadeGestoraField = value;
            }
        }
        
        public tcLoteRps LoteRps {
            get {
                return this.loteRpsField;
            }
            set {
                this.loteRpsField = value;
            }
        }
        
        public string Versao {
            get {
                return this.versaoField;
            }
            set {
                this.versaoField = value;
            }
        }
    }
    

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcLoteRps {
        
        private string numeroLoteField;
        
        private tcIdentificacaoPrestador identificacaoPrestadorField;
        
        private int quantidadeRpsField;
        
        private tcDeclaracaoPrestacaoServico[] listaRpsField;
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string NumeroLote {
            get {
                return this.numeroLoteField;
            }
            set {
                this.numeroLoteField = value;
            }
        }
        
        public tcIdentificacaoPrestador IdentificacaoPrestador {
            get {
                return this.identificacaoPrestadorField;
            }
            set {
                this.identificacaoPrestadorField = value;
            }
        }
        
        public int QuantidadeRps {
            get {
                return this.quantidadeRpsField;
            }
            set {
                this.quantidadeRpsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute("DeclaracaoPrestacaoServico", IsNullable=false)]
        public tcDeclaracaoPrestacaoServico[] ListaRps {
            get {
                return this.listaRpsField;
            }
            set {
                this.listaRpsField = value;
            }
        }
    }
    

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcSituacaoRequerimentoCancelamento {
        
        private string codigoField;
        
        private string descricaoField;
        
        private System.DateTime dataRequerimentoField;
        
        private System.DateTime dataAvaliacaoField;

        private bool dataAvaliacaoFieldSpecified;

        private string protocoloField;
        
        private string justificativaCancelamentoField;
        
        private string observacaoField;
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string Codigo {
            get {
                return this.codigoField;
            }
            set {
                this.codigoField = value;
            }
        }
        
        public string Descricao {
            get {
                return this.descricaoField;
            }
            set {
                this.descricaoField = value;
            }
        }
        
        public System.DateTime DataRequerimento {
            get {
                return this.dataRequerimentoField;
            }
            set {
                this.dataRequerimentoField = value;
            }
        }
        
        public System.DateTime DataAvaliacao {
            get {
                return this.dataAvaliacaoField;
            }
            set {
                this.dataAvaliacaoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DataAvaliacaoSpecified {
            get {
                return this.dataAvaliacaoFieldSpecified;
            }
            set {
                this.dataAvaliacaoFieldSpecified = value;
            }
        }
        
        public string Protocolo {
            get {
                return this.protocoloField;
            }
            set {
                this.protocoloField = value;
            }
        }
        
        public string JustificativaCancelamento {
            get {
                return this.justificativaCancelamentoField;
            }
            set {
                this.justificativaCancelamentoField = value;
            }
        }
        
        public string Observacao {
            get {
                return this.observacaoField;
            }
            set {
                this.observacaoField = value;
            }
        }
    }
}
