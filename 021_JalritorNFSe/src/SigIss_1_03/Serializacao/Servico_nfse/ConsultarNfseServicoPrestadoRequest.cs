namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfseServicoPrestado", WrapperNamespace="http://iss.londrina.pr.gov.br/ws/v1_03", IsWrapped=true)]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="ConsultarNfseServicoPrestado", Namespace="http://iss.londrina.pr.gov.br/ws/v1_03")]
    public class ConsultarNfseServicoPrestadoRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public tcConsultarNfseServicoPrestadoEnvio ConsultarNfseServicoPrestadoEnvio;
        
        public ConsultarNfseServicoPrestadoRequest() {
        }
        
        public ConsultarNfseServicoPrestadoRequest(tcConsultarNfseServicoPrestadoEnvio ConsultarNfseServicoPrestadoEnvio) {
            this.ConsultarNfseServicoPrestadoEnvio = ConsultarNfseServicoPrestadoEnvio;
        }
    }
}
