using System.Xml.Serialization;

namespace Jalritor.NFS_e.Softplan_1_0.Serializacao
{

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public partial class xmlCancelamentoNfpse
    {

        private string motivoCancelamentoField;

        private string nuAedfField;

        private string nuNotaFiscalField;

        private string codigoVerificacaoField;

        public string motivoCancelamento
        {
            get
            {
                return this.motivoCancelamentoField;
            }
            set
            {
                this.motivoCancelamentoField = value;
            }
        }

        public string nuAedf
        {
            get
            {
                return this.nuAedfField;
            }
            set
            {
                this.nuAedfField = value;
            }
        }

        public string nuNotaFiscal
        {
            get
            {
                return this.nuNotaFiscalField;
            }
            set
            {
                this.nuNotaFiscalField = value;
            }
        }

        public string codigoVerificacao
        {
            get
            {
                return this.codigoVerificacaoField;
            }
            set
            {
                this.codigoVerificacaoField = value;
            }
        }
    }
}
