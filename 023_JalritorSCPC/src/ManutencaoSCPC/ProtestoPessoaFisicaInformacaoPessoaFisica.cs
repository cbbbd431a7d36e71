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
    public class ProtestoPessoaFisicaInformacaoPessoaFisica : INotifyPropertyChanged
    {
        private long cPFConsultadoField;
        private string dataHoraConsultaField;

        [XmlElementAttribute(Order = 0)]
        public long CPFConsultado
        {
            get
            {
                return this.cPFConsultadoField;
            }
            set
            {
                this.cPFConsultadoField = value;
                this.RaisePropertyChanged("CPFConsultado");
            }
        }

        [XmlElementAttribute(Order = 1)]
        public string DataHoraConsulta
        {
            get
            {
                return this.dataHoraConsultaField;
            }
            set
            {
                this.dataHoraConsultaField = value;
                this.RaisePropertyChanged("DataHoraConsulta");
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
