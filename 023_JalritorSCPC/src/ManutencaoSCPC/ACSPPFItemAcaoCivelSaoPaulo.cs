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
    public class ACSPPFItemAcaoCivelSaoPaulo : INotifyPropertyChanged
    {
        private string razaoSocialField;
        private Nullable<TipoDocumentoEnum> tipoDocumentoField;
        private string numeroDocumentoField;
        private string documentoField;
        private string foroField;
        private string varaField;
        private Nullable<int> numeroProcessoField;
        private Nullable<int> anoProcessoField;
        private string dataDistribuicaoField;
        private string autorProcessoField;
        private string descricaoAcaoCivelField;
        private string observacaoField;

        [XmlElementAttribute(Order = 0)]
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

        [XmlElementAttribute(IsNullable = true, Order = 1)]
        public Nullable<TipoDocumentoEnum> TipoDocumento
        {
            get
            {
                return this.tipoDocumentoField;
            }
            set
            {
                this.tipoDocumentoField = value;
                this.RaisePropertyChanged("TipoDocumento");
            }
        }

        [XmlElementAttribute(Order = 2)]
        public string NumeroDocumento
        {
            get
            {
                return this.numeroDocumentoField;
            }
            set
            {
                this.numeroDocumentoField = value;
                this.RaisePropertyChanged("NumeroDocumento");
            }
        }

        [XmlElementAttribute(Order = 3)]
        public string Documento
        {
            get
            {
                return this.documentoField;
            }
            set
            {
                this.documentoField = value;
                this.RaisePropertyChanged("Documento");
            }
        }

        [XmlElementAttribute(Order = 4)]
        public string Foro
        {
            get
            {
                return this.foroField;
            }
            set
            {
                this.foroField = value;
                this.RaisePropertyChanged("Foro");
            }
        }

        [XmlElementAttribute(Order = 5)]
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

        [XmlElementAttribute(IsNullable = true, Order = 6)]
        public Nullable<int> NumeroProcesso
        {
            get
            {
                return this.numeroProcessoField;
            }
            set
            {
                this.numeroProcessoField = value;
                this.RaisePropertyChanged("NumeroProcesso");
            }
        }

        [XmlElementAttribute(IsNullable = true, Order = 7)]
        public Nullable<int> AnoProcesso
        {
            get
            {
                return this.anoProcessoField;
            }
            set
            {
                this.anoProcessoField = value;
                this.RaisePropertyChanged("AnoProcesso");
            }
        }

        [XmlElementAttribute(Order = 8)]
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

        [XmlElementAttribute(Order = 9)]
        public string AutorProcesso
        {
            get
            {
                return this.autorProcessoField;
            }
            set
            {
                this.autorProcessoField = value;
                this.RaisePropertyChanged("AutorProcesso");
            }
        }

        [XmlElementAttribute(Order = 10)]
        public string DescricaoAcaoCivel
        {
            get
            {
                return this.descricaoAcaoCivelField;
            }
            set
            {
                this.descricaoAcaoCivelField = value;
                this.RaisePropertyChanged("DescricaoAcaoCivel");
            }
        }

        [XmlElementAttribute(Order = 11)]
        public string Observacao
        {
            get
            {
                return this.observacaoField;
            }
            set
            {
                this.observacaoField = value;
                this.RaisePropertyChanged("Observacao");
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
