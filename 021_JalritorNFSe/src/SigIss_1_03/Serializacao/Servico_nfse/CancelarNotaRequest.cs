namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelarNota", WrapperNamespace="http://iss.londrina.pr.gov.br/ws/v1_03", IsWrapped=true)]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="CancelarNota", Namespace="http://iss.londrina.pr.gov.br/ws/v1_03")]
    public class CancelarNotaRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public tcDescricaoCancelaNota DescricaoCancelaNota;
        
        public CancelarNotaRequest() {
        }
        
        public CancelarNotaRequest(tcDescricaoCancelaNota DescricaoCancelaNota) {
            this.DescricaoCancelaNota = DescricaoCancelaNota;
        }
    }
}
