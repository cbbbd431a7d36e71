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
    public class ACSPPFInformacaoComplementar : INotifyPropertyChanged
    {
        private string textoField;
        private string origemField;
        private string ufField;
        private string tipoField;

        [XmlElementAttribute(Order = 0)]
        public string Texto
        {
            get
            {
                return this.textoField;
            }
            set
            {
                this.textoField = value;
                this.RaisePropertyChanged("Texto");
            }
        }

        [XmlElementAttribute(Order = 1)]
        public string Origem
        {
            get
            {
                return this.origemField;
            }
            set
            {
                this.origemField = value;
                this.RaisePropertyChanged("Origem");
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

        [XmlElementAttribute(Order = 3)]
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
