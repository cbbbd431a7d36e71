using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Jalritor.SCPC.ManutencaoSCPC
{
    [Serializable()]
    [GeneratedCode("System.Xml", "4.7.3056.0")]
    [DebuggerStepThrough()]
    [DesignerCategory("code")]
    [XmlType(Namespace = "http://tempuri.org/")]
    public class ACSPPFTotaisSCPC : INotifyPropertyChanged
    {
        private int totalDebitosCompradorField;
        private int totalDebitosAvalistaField;
        private string existeInformacoesComplementaresField;
        private string ufField;
        private string tipoField;
        private ACSPPFInformacaoComplementar[] informacoesComplementaresField;

        [XmlElementAttribute(Order = 0)]
        public int TotalDebitosComprador
        {
            get
            {
                return this.totalDebitosCompradorField;
            }
            set
            {
                this.totalDebitosCompradorField = value;
                this.RaisePropertyChanged("TotalDebitosComprador");
            }
        }

        [XmlElementAttribute(Order = 1)]
        public int TotalDebitosAvalista
        {
            get
            {
                return this.totalDebitosAvalistaField;
            }
            set
            {
                this.totalDebitosAvalistaField = value;
                this.RaisePropertyChanged("TotalDebitosAvalista");
            }
        }

        [XmlElementAttribute(Order = 2)]
        public string ExisteInformacoesComplementares
        {
            get
            {
                return this.existeInformacoesComplementaresField;
            }
            set
            {
                this.existeInformacoesComplementaresField = value;
                this.RaisePropertyChanged("ExisteInformacoesComplementares");
            }
        }

        [XmlElementAttribute(Order = 3)]
        public string UF
        {
            get
            {
                return this.ufField;
            }
            set
            {
                this.ufField = value;
                this.RaisePropertyChanged("UF");
            }
        }

        [XmlElementAttribute(Order = 4)]
        public string Tipo
        {
            get
            {
                return this.tipoField;
            }
            set
            {
                this.tipoField = value;
                this.RaisePropertyChanged("Tipo");
            }
        }

        [XmlArrayAttribute(Order = 5)]
        public ACSPPFInformacaoComplementar[] InformacoesComplementares
        {
            get
            {
                return this.informacoesComplementaresField;
            }
            set
            {
                this.informacoesComplementaresField = value;
                this.RaisePropertyChanged("InformacoesComplementares");
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName)
        {
            PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null))
            {
                propertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
