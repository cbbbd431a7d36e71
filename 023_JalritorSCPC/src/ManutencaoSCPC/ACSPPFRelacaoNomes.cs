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
    public class ACSPPFRelacaoNomes : INotifyPropertyChanged
    {
        private string nomeField;
        private string dataNascimentoField;
        private Nullable<int> totalNomesField;
        private ACSPPFItemRelacaoNomes[] itensField;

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

        [XmlElementAttribute(IsNullable = true, Order = 2)]
        public Nullable<int> TotalNomes
        {
            get
            {
                return this.totalNomesField;
            }
            set
            {
                this.totalNomesField = value;
                this.RaisePropertyChanged("TotalNomes");
            }
        }

        [XmlArrayAttribute(Order = 3)]
        public ACSPPFItemRelacaoNomes[] Itens
        {
            get
            {
                return this.itensField;
            }
            set
            {
                this.itensField = value;
                this.RaisePropertyChanged("Itens");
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
