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
    public class ACSPPFConjugeNaturalidade : INotifyPropertyChanged
    {
        private string nomeConjugeField;
        private string naturalidadeField;
        private string ufField;

        [XmlElementAttribute(Order = 0)]
        public string NomeConjuge
        {
            get
            {
                return this.nomeConjugeField;
            }
            set
            {
                this.nomeConjugeField = value;
                this.RaisePropertyChanged("NomeConjuge");
            }
        }

        [XmlElementAttribute(Order = 1)]
        public string Naturalidade
        {
            get
            {
                return this.naturalidadeField;
            }
            set
            {
                this.naturalidadeField = value;
                this.RaisePropertyChanged("Naturalidade");
            }
        }

        [XmlElementAttribute(Order = 2)]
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
