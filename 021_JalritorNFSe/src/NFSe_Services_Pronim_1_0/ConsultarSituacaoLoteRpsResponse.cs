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
    [System.ServiceModel.MessageContractAttribute(WrapperName = "ConsultarSituacaoLoteRpsResponse", WrapperNamespace = "http://tempuri.org/", IsWrapped = true)]
    public partial class ConsultarSituacaoLoteRpsResponse
    {
        [System.ServiceModel.MessageHeaderAttribute(Namespace = "http://tempuri.org/")]
        public Cabecalho cabecalho;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://tempuri.org/", Order = 0)]
        public string ConsultarSituacaoLoteRpsResult;

        public ConsultarSituacaoLoteRpsResponse()
        {
        }
        public ConsultarSituacaoLoteRpsResponse(Cabecalho cabecalho, string ConsultarSituacaoLoteRpsResult)
        {
            this.cabecalho = cabecalho;
            this.ConsultarSituacaoLoteRpsResult = ConsultarSituacaoLoteRpsResult;
        }
    }
}
