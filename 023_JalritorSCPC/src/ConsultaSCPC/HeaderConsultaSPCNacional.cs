namespace Jalritor.SCPC.ConsultaSCPC {
    using Jalritor.SCPC.ManutencaoSCPC;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class HeaderConsultaSPCNacional : CpfCnpjPessoa {
        
        private DespachoRetornoEnum despachoRetornoField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public DespachoRetornoEnum DespachoRetorno {
            get {
                return this.despachoRetornoField;
            }
            set {
                this.despachoRetornoField = value;
                this.RaisePropertyChanged("DespachoRetorno");
            }
        }
    }
}
