namespace Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcDadosServico {
        
        private string discriminacaoField;
        
        private string codigoCnaeField;
        
        private string itemLei116Field;
        
        private decimal quantidadeField;
        
        private decimal valorServicoField;
        
        private decimal valorDescontoField;
        
        private bool valorDescontoFieldSpecified;
        
        private tcDadosProfissionalParceiro dadosProfissionalParceiroField;
        
        /// <remarks/>
        public string Discriminacao {
            get {
                return this.discriminacaoField;
            }
            set {
                this.discriminacaoField = value;
            }
        }
        
        /// <remarks/>
        public string CodigoCnae {
            get {
                return this.codigoCnaeField;
            }
            set {
                this.codigoCnaeField = value;
            }
        }
        
        /// <remarks/>
        public string ItemLei116 {
            get {
                return this.itemLei116Field;
            }
            set {
                this.itemLei116Field = value;
            }
        }
        
        /// <remarks/>
        public decimal Quantidade {
            get {
                return this.quantidadeField;
            }
            set {
                this.quantidadeField = value;
            }
        }
        
        /// <remarks/>
        public decimal ValorServico {
            get {
                return this.valorServicoField;
            }
            set {
                this.valorServicoField = value;
            }
        }
        
        /// <remarks/>
        public decimal ValorDesconto {
            get {
                return this.valorDescontoField;
            }
            set {
                this.valorDescontoField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorDescontoSpecified {
            get {
                return this.valorDescontoFieldSpecified;
            }
            set {
                this.valorDescontoFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public tcDadosProfissionalParceiro DadosProfissionalParceiro {
            get {
                return this.dadosProfissionalParceiroField;
            }
            set {
                this.dadosProfissionalParceiroField = value;
            }
        }
    }
}
