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
    public class ACSPPFItemRelacaoNomes : INotifyPropertyChanged
    {
        private string nomeField;
        private string dataNascimentoField;
        private string documento1Field;
        private string documento2Field;

        [XmlElementAttribute(Order = 0)]
        public string Nome
        {
            get
            {
                return this.nomeField;
            }
            set
            {
                this.nomeField = value;
                this.RaisePropertyChanged("Nome");
            }
        }

        [XmlElementAttribute(Order = 1)]
        public string DataNascimento
        {
            get
            {
                return this.dataNascimentoField;
            }
            set
            {
                this.dataNascimentoField = value;
                this.RaisePropertyChanged("DataNascimento");
            }
        }

        [XmlElementAttribute(Order = 2)]
        public string Documento1
        {
            get
            {
                return this.documento1Field;
            }
            set
            {
                this.documento1Field = value;
                this.RaisePropertyChanged("Documento1");
            }
        }

        [XmlElementAttribute(Order = 3)]
        public string Documento2
        {
            get
            {
                return this.documento2Field;
            }
            set
            {
                this.documento2Field = value;
                this.RaisePropertyChanged("Documento2");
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
