namespace Jalritor.NFS_e.Infisc_1_1.Serializacao.servico_nfse {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class envioLote {
        
        private string cNPJField;
        
        private string dhTransField;
        
        private NFSe[] nFSeField;
        
        private SignatureType signatureField;
        
        private string versaoField;

        public envioLote() {
            this.versaoField = "1.0";
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string CNPJ {
            get {
                return this.cNPJField;
            }
            set {
                this.cNPJField = value;
            }
        }
        
        /// <remarks/>
        public string dhTrans {
            get {
                return this.dhTransField;
            }
            set {
                this.dhTransField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("NFS-e")]
        public NFSe[] NFSe {
            get {
                return this.nFSeField;
            }
            set {
                this.nFSeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature {
            get {
                return this.signatureField;
            }
            set {
                this.signatureField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute]
        public string versao {
            get {
                return this.versaoField;
            }
            set {
                this.versaoField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute("NFS-e", Namespace="", IsNullable=false)]
    public class NFSe
    {

        private infNFSe infNFSeField;

        /// <remarks/>
        public infNFSe infNFSe
        {
            get
            {
                return this.infNFSeField;
            }
            set
            {
                this.infNFSeField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class infNFSe {
        
        private Id idField;
        
        private prest prestField;
        
        private TomS tomSField;
        
        private dadosDaObra dadosDaObraField;
        
        private transportadora transportadoraField;
        
        private det[] detField;
        
        private total totalField;
        
        private fat[] faturasField;
        
        private string infAdicLTField;
        
        private string infAdicESField;
        
        private string[] infAdicField;
        
        private string infAdicATField;
        
        private string versaoField;
        
        /// <remarks/>
        public Id Id {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }
        
        /// <remarks/>
        public prest prest {
            get {
                return this.prestField;
            }
            set {
                this.prestField = value;
            }
        }
        
        /// <remarks/>
        public TomS TomS {
            get {
                return this.tomSField;
            }
            set {
                this.tomSField = value;
            }
        }

        /// <remarks/>
        public dadosDaObra dadosDaObra
        {
            get
            {
                return this.dadosDaObraField;
            }
            set
            {
                this.dadosDaObraField = value;
            }
        }
        
        /// <remarks/>
        public transportadora transportadora {
            get {
                return this.transportadoraField;
            }
            set {
                this.transportadoraField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("det")]
        public det[] det {
            get {
                return this.detField;
            }
            set {
                this.detField = value;
            }
        }
        
        /// <remarks/>
        public total total {
            get {
                return this.totalField;
            }
            set {
                this.totalField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("fat", IsNullable=false)]
        public fat[] faturas {
            get {
                return this.faturasField;
            }
            set {
                this.faturasField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string infAdicLT {
            get {
                return this.infAdicLTField;
            }
            set {
                this.infAdicLTField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string infAdicES {
            get {
                return this.infAdicESField;
            }
            set {
                this.infAdicESField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("infAdic")]
        public string[] infAdic {
            get {
                return this.infAdicField;
            }
            set {
                this.infAdicField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string infAdicAT {
            get {
                return this.infAdicATField;
            }
            set {
                this.infAdicATField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao {
            get {
                return this.versaoField;
            }
            set {
                this.versaoField = value;
            }
        }
    }
}
