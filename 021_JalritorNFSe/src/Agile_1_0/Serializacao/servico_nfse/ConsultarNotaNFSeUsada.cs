namespace Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcNotaUsada {
        
        private tcCpfCnpj cpfCnpjField;
        
        private string nomeFornecedorField;
        
        private string numeroNFField;
        
        private System.DateTime dataNFField;
        
        private bool dataNFFieldSpecified;
        
        private tcItemUsado[] listaItemUsadoField;
        
        /// <remarks/>
        public tcCpfCnpj CpfCnpj {
            get {
                return this.cpfCnpjField;
            }
            set {
                this.cpfCnpjField = value;
            }
        }
        
        /// <remarks/>
        public string NomeFornecedor {
            get {
                return this.nomeFornecedorField;
            }
            set {
                this.nomeFornecedorField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string NumeroNF {
            get {
                return this.numeroNFField;
            }
            set {
                this.numeroNFField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime DataNF {
            get {
                return this.dataNFField;
            }
            set {
                this.dataNFField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DataNFSpecified {
            get {
                return this.dataNFFieldSpecified;
            }
            set {
                this.dataNFFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("ItemUsado", IsNullable=false)]
        public tcItemUsado[] ListaItemUsado {
            get {
                return this.listaItemUsadoField;
            }
            set {
                this.listaItemUsadoField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcItemUsado {
        
        private string idItemUsadoField;
        
        private string descricaoItemUsadoField;
        
        private string idUnidadeMedidaField;
        
        private string descricaoUnidadeMedidaField;
        
        private decimal quantidadeField;
        
        private decimal valorTotalField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string IdItemUsado {
            get {
                return this.idItemUsadoField;
            }
            set {
                this.idItemUsadoField = value;
            }
        }
        
        /// <remarks/>
        public string DescricaoItemUsado {
            get {
                return this.descricaoItemUsadoField;
            }
            set {
                this.descricaoItemUsadoField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string IdUnidadeMedida {
            get {
                return this.idUnidadeMedidaField;
            }
            set {
                this.idUnidadeMedidaField = value;
            }
        }
        
        /// <remarks/>
        public string DescricaoUnidadeMedida {
            get {
                return this.descricaoUnidadeMedidaField;
            }
            set {
                this.descricaoUnidadeMedidaField = value;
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
        public decimal ValorTotal {
            get {
                return this.valorTotalField;
            }
            set {
                this.valorTotalField = value;
            }
        }
    }
}
