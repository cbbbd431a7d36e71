namespace Jalritor.NFS_e.Infisc_1_1.Serializacao.servico_nfse {
    using System.Xml.Serialization;
    using Evvavex.Serialization;
    using Jalritor.NFS_e.Infisc_1_1.Serializacao;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Id {
        
        private string cNFSeField;
        
        private string modField;
        
        private string serieField;
        
        private string nNFSeField;
        
        private System.DateTime dEmiField;
        
        private string hEmiField;
        
        private string tpNFField;
        
        private string refNFField;
        
        private string tpImpField;
        
        private string tpEmisField;
        
        private string canceladaField;
        
        private string[] motCancField;
        
        private System.DateTime dataCancField;
        
        private bool dataCancFieldSpecified;
        
        private string notaSubField;
        
        private string canhotoField;
        
        private string ambienteEmiField;
        
        private string formaEmiField;
        
        private string empreitadaGlobalField;
        
        private string codRPSField;
        
        private string rpsField;
        
        private string serierpsField;
        
        private System.DateTime dataEmissaoRpsPapelField;
        
        private bool dataEmissaoRpsPapelFieldSpecified;
        
        [System.Xml.Serialization.XmlElementAttribute("cNFS-e", DataType="positiveInteger")]
        public string cNFSe {
            get {
                return this.cNFSeField;
            }
            set {
                this.cNFSeField = value;
            }
        }
        
        public string mod {
            get {
                return this.modField;
            }
            set {
                this.modField = value;
            }
        }
        
        public string serie {
            get {
                return this.serieField;
            }
            set {
                this.serieField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("nNFS-e", DataType="token")]
        public string nNFSe {
            get {
                return this.nNFSeField;
            }
            set {
                this.nNFSeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime dEmi {
            get {
                return this.dEmiField;
            }
            set {
                this.dEmiField = value;
            }
        }
        
        public string hEmi {
            get {
                return this.hEmiField;
            }
            set {
                this.hEmiField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string tpNF {
            get {
                return this.tpNFField;
            }
            set {
                this.tpNFField = value;
            }
        }
        
        public string refNF {
            get {
                return this.refNFField;
            }
            set {
                this.refNFField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string tpImp {
            get {
                return this.tpImpField;
            }
            set {
                this.tpImpField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string tpEmis {
            get {
                return this.tpEmisField;
            }
            set {
                this.tpEmisField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string cancelada {
            get {
                return this.canceladaField;
            }
            set {
                this.canceladaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("motCanc", DataType="token")]
        public string[] motCanc {
            get {
                return this.motCancField;
            }
            set {
                this.motCancField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime dataCanc {
            get {
                return this.dataCancField;
            }
            set {
                this.dataCancField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool dataCancSpecified {
            get {
                return this.dataCancFieldSpecified;
            }
            set {
                this.dataCancFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string notaSub {
            get {
                return this.notaSubField;
            }
            set {
                this.notaSubField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string canhoto {
            get {
                return this.canhotoField;
            }
            set {
                this.canhotoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string ambienteEmi {
            get {
                return this.ambienteEmiField;
            }
            set {
                this.ambienteEmiField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string formaEmi {
            get {
                return this.formaEmiField;
            }
            set {
                this.formaEmiField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string empreitadaGlobal {
            get {
                return this.empreitadaGlobalField;
            }
            set {
                this.empreitadaGlobalField = value;
            }
        }
        
        public string codRPS {
            get {
                return this.codRPSField;
            }
            set {
                this.codRPSField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string rps {
            get {
                return this.rpsField;
            }
            set {
                this.rpsField = value;
            }
        }
        
        public string serierps {
            get {
                return this.serierpsField;
            }
            set {
                this.serierpsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime dataEmissaoRpsPapel {
            get {
                return this.dataEmissaoRpsPapelField;
            }
            set {
                this.dataEmissaoRpsPapelField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool dataEmissaoRpsPapelSpecified {
            get {
                return this.dataEmissaoRpsPapelFieldSpecified;
            }
            set {
                this.dataEmissaoRpsPapelFieldSpecified = value;
            }
        }
    }
}
