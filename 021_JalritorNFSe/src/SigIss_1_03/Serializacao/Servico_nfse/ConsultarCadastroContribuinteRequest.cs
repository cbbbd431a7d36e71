namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarCadastroContribuinte", WrapperNamespace="http://iss.londrina.pr.gov.br/ws/v1_03", IsWrapped=true)]
    public class ConsultarCadastroContribuinteRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public tcConsultarCadastroContribuinteEnvio ConsultarCadastroContribuinteEnvio;
        
        public ConsultarCadastroContribuinteRequest() {
        }
        
        public ConsultarCadastroContribuinteRequest(tcConsultarCadastroContribuinteEnvio ConsultarCadastroContribuinteEnvio) {
            this.ConsultarCadastroContribuinteEnvio = ConsultarCadastroContribuinteEnvio;
        }
    }
}
