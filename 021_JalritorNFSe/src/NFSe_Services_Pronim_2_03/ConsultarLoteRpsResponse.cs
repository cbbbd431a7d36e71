namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_03 {
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarLoteRpsResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class ConsultarLoteRpsResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ConsultarLoteRpsResult;

        public ConsultarLoteRpsResponse() {
        }
        
        public ConsultarLoteRpsResponse(Cabecalho cabecalho, string ConsultarLoteRpsResult) {
            this.cabecalho = cabecalho;
            this.ConsultarLoteRpsResult = ConsultarLoteRpsResult;
        }
    }
}
