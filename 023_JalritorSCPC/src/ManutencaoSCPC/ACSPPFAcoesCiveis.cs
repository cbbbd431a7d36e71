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
    public class ACSPPFAcoesCiveis : INotifyPropertyChanged
    {
        private Nullable<int> qtdAcaoCivelField;
        private string dataInicialField;
        private string dataFinalField;
        private ACSPPFItemAcaoCivelSaoPaulo[] itensSaoPauloField;
        private ACSPPFItemAcaoCivelOutrosEstados[] itensOutrosEstadosField;

        [XmlElementAttribute(IsNullable = true, Order = 0)]
        public Nullable<int> QtdAcaoCivel
        {
            get
            {
                return this.qtdAcaoCivelField;
            }
            set
            {
                this.qtdAcaoCivelField = value;
                this.RaisePropertyChanged("QtdAcaoCivel");
            }
        }

        [XmlElementAttribute(Order = 1)]
        public string DataInicial
        {
            get
            {
                return this.dataInicialField;
            }
            set
            {
                this.dataInicialField = value;
                this.RaisePropertyChanged("DataInicial");
            }
        }

        [XmlElementAttribute(Order = 2)]
        public string DataFinal
        {
            get
            {
                return this.dataFinalField;
            }
            set
            {
                this.dataFinalField = value;
                this.RaisePropertyChanged("DataFinal");
            }
        }

        [XmlArrayAttribute(Order = 3)]
        public ACSPPFItemAcaoCivelSaoPaulo[] ItensSaoPaulo
        {
            get
            {
                return this.itensSaoPauloField;
            }
            set
            {
                this.itensSaoPauloField = value;
                this.RaisePropertyChanged("ItensSaoPaulo");
            }
        }

        [XmlArrayAttribute(Order = 4)]
        public ACSPPFItemAcaoCivelOutrosEstados[] ItensOutrosEstados
        {
            get
            {
                return this.itensOutrosEstadosField;
            }
            set
            {
                this.itensOutrosEstadosField = value;
                this.RaisePropertyChanged("ItensOutrosEstados");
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
