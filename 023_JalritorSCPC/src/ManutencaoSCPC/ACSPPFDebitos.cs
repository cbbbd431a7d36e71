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
    public class ACSPPFDebitos : INotifyPropertyChanged
    {
        private int totalDebitosDevedorField;
        private int totalDebitosAvalistaField;
        private decimal valorAcumuladoField;
        private string dataPrimeiroDebitoField;
        private decimal valorPrimeiroDebitoField;
        private string dataMaiorDebitoField;
        private decimal valorMaiorDebitoField;
        private ACSPPFItemDebito[] itensDebitosField;

        [XmlElementAttribute(Order = 0)]
        public int TotalDebitosDevedor
        {
            get
            {
                return this.totalDebitosDevedorField;
            }
            set
            {
                this.totalDebitosDevedorField = value;
                this.RaisePropertyChanged("TotalDebitosDevedor");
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
        public decimal ValorAcumulado
        {
            get
            {
                return this.valorAcumuladoField;
            }
            set
            {
                this.valorAcumuladoField = value;
                this.RaisePropertyChanged("ValorAcumulado");
            }
        }

        [XmlElementAttribute(Order = 3)]
        public string DataPrimeiroDebito
        {
            get
            {
                return this.dataPrimeiroDebitoField;
            }
            set
            {
                this.dataPrimeiroDebitoField = value;
                this.RaisePropertyChanged("DataPrimeiroDebito");
            }
        }

        [XmlElementAttribute(Order = 4)]
        public decimal ValorPrimeiroDebito
        {
            get
            {
                return this.valorPrimeiroDebitoField;
            }
            set
            {
                this.valorPrimeiroDebitoField = value;
                this.RaisePropertyChanged("ValorPrimeiroDebito");
            }
        }

        [XmlElementAttribute(Order = 5)]
        public string DataMaiorDebito
        {
            get
            {
                return this.dataMaiorDebitoField;
            }
            set
            {
                this.dataMaiorDebitoField = value;
                this.RaisePropertyChanged("DataMaiorDebito");
            }
        }

        [XmlElementAttribute(Order = 6)]
        public decimal ValorMaiorDebito
        {
            get
            {
                return this.valorMaiorDebitoField;
            }
            set
            {
                this.valorMaiorDebitoField = value;
                this.RaisePropertyChanged("ValorMaiorDebito");
            }
        }

        [XmlArrayAttribute(Order = 7)]
        public ACSPPFItemDebito[] ItensDebitos
        {
            get
            {
                return this.itensDebitosField;
            }
            set
            {
                this.itensDebitosField = value;
                this.RaisePropertyChanged("ItensDebitos");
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
