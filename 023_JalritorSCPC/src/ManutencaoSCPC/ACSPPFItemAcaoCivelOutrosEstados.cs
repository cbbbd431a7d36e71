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
    public class ACSPPFItemAcaoCivelOutrosEstados : INotifyPropertyChanged
    {
        private string varaField;
        private string acaoField;
        private string dataDistribuicaoField;
        private string pracaField;
        private string ufField;

        [XmlElementAttribute(Order = 0)]
        public string Vara
        {
            get
            {
                return this.varaField;
            }
            set
            {
                this.varaField = value;
                this.RaisePropertyChanged("Vara");
            }
        }

        [XmlElementAttribute(Order = 1)]
        public string Acao
        {
            get
            {
                return this.acaoField;
            }
            set
            {
                this.acaoField = value;
                this.RaisePropertyChanged("Acao");
            }
        }

        [XmlElementAttribute(Order = 2)]
        public string DataDistribuicao
        {
            get
            {
                return this.dataDistribuicaoField;
            }
            set
            {
                this.dataDistribuicaoField = value;
                this.RaisePropertyChanged("DataDistribuicao");
            }
        }

        [XmlElementAttribute(Order = 3)]
        public string Praca
        {
            get
            {
                return this.pracaField;
            }
            set
            {
                this.pracaField = value;
                this.RaisePropertyChanged("Praca");
            }
        }

        [XmlElementAttribute(Order = 4)]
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
