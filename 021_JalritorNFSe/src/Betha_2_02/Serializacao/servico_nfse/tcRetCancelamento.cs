namespace Jalritor.NFS_e.Betha_2_02.Serializacao.servico_nfse
{

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.betha.com.br/e-nota-contribuinte-ws")]
    public class tcRetCancelamento
    {

        private tcCancelamentoNfse nfseCancelamentoField;

        /// <remarks/>
        public tcCancelamentoNfse NfseCancelamento
        {
            get
            {
                return this.nfseCancelamentoField;
            }
            set
            {
                this.nfseCancelamentoField = value;
            }
        }
    }
}
