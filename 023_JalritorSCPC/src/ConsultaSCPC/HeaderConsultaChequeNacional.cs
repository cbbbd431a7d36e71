namespace Jalritor.SCPC.ConsultaSCPC {
    using Jalritor.SCPC.ManutencaoSCPC;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class HeaderConsultaChequeNacional : CpfCnpjPessoa {
        
        private DespachoRetornoChequeEnum despachoRetornoField;
        
        private string mensagemErroField;
        
        private SustadoChequeNacional[] sustadosField;
        
        private InformacaoComplementarChequeNacional[] infoComplementaresField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public DespachoRetornoChequeEnum DespachoRetorno {
            get {
                return this.despachoRetornoField;
            }
            set {
                this.despachoRetornoField = value;
                this.RaisePropertyChanged("DespachoRetorno");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string MensagemErro {
            get {
                return this.mensagemErroField;
            }
            set {
                this.mensagemErroField = value;
                this.RaisePropertyChanged("MensagemErro");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=2)]
        public SustadoChequeNacional[] Sustados {
            get {
                return this.sustadosField;
            }
            set {
                this.sustadosField = value;
                this.RaisePropertyChanged("Sustados");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=3)]
        public InformacaoComplementarChequeNacional[] InfoComplementares {
            get {
                return this.infoComplementaresField;
            }
            set {
                this.infoComplementaresField = value;
                this.RaisePropertyChanged("InfoComplementares");
            }
        }
    }
}
