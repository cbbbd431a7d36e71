namespace Jalritor.SCPC.ConsultaSCPC {
    using Jalritor.SCPC.ManutencaoSCPC;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class InformacaoReceitaFederal : CpfCnpjPessoa {
        
        private string nomeMaeField;
        
        private string numeroTituloEleitorField;
        
        private string statusCPFField;
        
        private string descricaoStatusField;
        
        private int numeroRemessaSRFField;
        
        private string dataInclusaoManualCPFField;
        
        private string siglaUsuarioInclusaoManualField;
        
        private string dataGeracaoRemessaSRFField;
        
        private string dataLeituraRemessaSRFField;
        
        private string horaInclusaoManualCPFField;
        
        private int codigoUsuarioDB2LeituraRemessaField;
        
        private string siglaUsuarioDB2LeituraRemessaField;
        
        private string nomeUsuarioDB2LeituraRemessaField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string NomeMae {
            get {
                return this.nomeMaeField;
            }
            set {
                this.nomeMaeField = value;
                this.RaisePropertyChanged("NomeMae");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string NumeroTituloEleitor {
            get {
                return this.numeroTituloEleitorField;
            }
            set {
                this.numeroTituloEleitorField = value;
                this.RaisePropertyChanged("NumeroTituloEleitor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string StatusCPF {
            get {
                return this.statusCPFField;
            }
            set {
                this.statusCPFField = value;
                this.RaisePropertyChanged("StatusCPF");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string DescricaoStatus {
            get {
                return this.descricaoStatusField;
            }
            set {
                this.descricaoStatusField = value;
                this.RaisePropertyChanged("DescricaoStatus");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public int NumeroRemessaSRF {
            get {
                return this.numeroRemessaSRFField;
            }
            set {
                this.numeroRemessaSRFField = value;
                this.RaisePropertyChanged("NumeroRemessaSRF");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string DataInclusaoManualCPF {
            get {
                return this.dataInclusaoManualCPFField;
            }
            set {
                this.dataInclusaoManualCPFField = value;
                this.RaisePropertyChanged("DataInclusaoManualCPF");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string SiglaUsuarioInclusaoManual {
            get {
                return this.siglaUsuarioInclusaoManualField;
            }
            set {
                this.siglaUsuarioInclusaoManualField = value;
                this.RaisePropertyChanged("SiglaUsuarioInclusaoManual");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string DataGeracaoRemessaSRF {
            get {
                return this.dataGeracaoRemessaSRFField;
            }
            set {
                this.dataGeracaoRemessaSRFField = value;
                this.RaisePropertyChanged("DataGeracaoRemessaSRF");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public string DataLeituraRemessaSRF {
            get {
                return this.dataLeituraRemessaSRFField;
            }
            set {
                this.dataLeituraRemessaSRFField = value;
                this.RaisePropertyChanged("DataLeituraRemessaSRF");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public string HoraInclusaoManualCPF {
            get {
                return this.horaInclusaoManualCPFField;
            }
            set {
                this.horaInclusaoManualCPFField = value;
                this.RaisePropertyChanged("HoraInclusaoManualCPF");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public int CodigoUsuarioDB2LeituraRemessa {
            get {
                return this.codigoUsuarioDB2LeituraRemessaField;
            }
            set {
                this.codigoUsuarioDB2LeituraRemessaField = value;
                this.RaisePropertyChanged("CodigoUsuarioDB2LeituraRemessa");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=11)]
        public string SiglaUsuarioDB2LeituraRemessa {
            get {
                return this.siglaUsuarioDB2LeituraRemessaField;
            }
            set {
                this.siglaUsuarioDB2LeituraRemessaField = value;
                this.RaisePropertyChanged("SiglaUsuarioDB2LeituraRemessa");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=12)]
        public string NomeUsuarioDB2LeituraRemessa {
            get {
                return this.nomeUsuarioDB2LeituraRemessaField;
            }
            set {
                this.nomeUsuarioDB2LeituraRemessaField = value;
                this.RaisePropertyChanged("NomeUsuarioDB2LeituraRemessa");
            }
        }
    }
}
