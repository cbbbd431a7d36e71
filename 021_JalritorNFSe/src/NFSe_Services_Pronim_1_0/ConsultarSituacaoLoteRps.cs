namespace Jalritor.NFS_e.NFSe_Services_Pronim_1_0
{
    using System.CodeDom.Compiler;
    using System.Diagnostics;
    using System.ServiceModel;
    using System.ComponentModel;
    using System.Xml.Serialization;
    using System.Net.Security;

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "ConsultarSituacaoLoteRps", WrapperNamespace = "http://tempuri.org/", IsWrapped = true)]
    public partial class ConsultarSituacaoLoteRps
    {
        [System.ServiceModel.MessageHeaderAttribute(Namespace = "http://tempuri.org/")]
        public Cabecalho cabecalho;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://tempuri.org/", Order = 0)]
        public string xmlEnvio;

        public ConsultarSituacaoLoteRps()
        {
        }
        public ConsultarSituacaoLoteRps(Cabecalho cabecalho, string xmlEnvio)
        {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
}
