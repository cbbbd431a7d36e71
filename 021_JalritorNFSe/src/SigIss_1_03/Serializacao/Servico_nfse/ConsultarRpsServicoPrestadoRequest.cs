namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarRpsServicoPrestado", WrapperNamespace="http://iss.londrina.pr.gov.br/ws/v1_03", IsWrapped=true)]
    public class ConsultarRpsServicoPrestadoRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public tcConsultarRpsServicoPrestadoEnvio ConsultarRpsServicoPrestadoEnvio;
        
        public ConsultarRpsServicoPrestadoRequest() {
        }
        
        public ConsultarRpsServicoPrestadoRequest(tcConsultarRpsServicoPrestadoEnvio ConsultarRpsServicoPrestadoEnvio) {
            this.ConsultarRpsServicoPrestadoEnvio = ConsultarRpsServicoPrestadoEnvio;
        }
    }
}
