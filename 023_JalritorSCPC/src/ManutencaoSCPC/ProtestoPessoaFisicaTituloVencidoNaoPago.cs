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
    public class ProtestoPessoaFisicaTituloVencidoNaoPago : INotifyPropertyChanged
    {
        private int quantidadeTitulosField;
        private string dataField;
        private string razaoSocialField;
        private TipoMoedaEnum moedaField;
        private decimal valorField;
        private string contratoField;

        [XmlElementAttribute(Order = 0)]
        public int QuantidadeTitulos
        {
            get
            {
                return this.quantidadeTitulosField;
            }
            set
            {
                this.quantidadeTitulosField = value;
                this.RaisePropertyChanged("QuantidadeTitulos");
            }
        }

        [XmlElementAttribute(Order = 1)]
        public string Data
        {
            get
            {
                return this.dataField;
            }
            set
            {
                this.dataField = value;
                this.RaisePropertyChanged("Data");
            }
        }

        [XmlElementAttribute(Order = 2)]
        public string RazaoSocial
        {
            get
            {
                return this.razaoSocialField;
            }
            set
            {
                this.razaoSocialField = value;
                this.RaisePropertyChanged("RazaoSocial");
            }
        }

        [XmlElementAttribute(Order = 3)]
        public TipoMoedaEnum Moeda
        {
            get
            {
                return this.moedaField;
            }
            set
            {
                this.moedaField = value;
                this.RaisePropertyChanged("Moeda");
            }
        }

        [XmlElementAttribute(Order = 4)]
        public decimal Valor
        {
            get
            {
                return this.valorField;
            }
            set
            {
                this.valorField = value;
                this.RaisePropertyChanged("Valor");
            }
        }

        [XmlElementAttribute(Order = 5)]
        public string Contrato
        {
            get
            {
                return this.contratoField;
            }
            set
            {
                this.contratoField = value;
                this.RaisePropertyChanged("Contrato");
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
