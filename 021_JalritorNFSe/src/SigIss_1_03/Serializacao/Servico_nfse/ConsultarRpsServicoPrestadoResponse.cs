namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarRpsServicoPrestadoResponse", WrapperNamespace="http://iss.londrina.pr.gov.br/ws/v1_03", IsWrapped=true)]
    public class ConsultarRpsServicoPrestadoResponse {
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RetornoNota", Namespace="")]
        public tcRetornoNota RetornoNota;
        
        [System.Xml.Serialization.XmlArrayAttribute(ElementName="Mensagens", Namespace="")]
        [System.Xml.Serialization.XmlArrayItemAttribute("item", Namespace="")]
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="")]
        public tcEstruturaDescricaoErros[] Mensagens;
        
        public ConsultarRpsServicoPrestadoResponse() {
        }
        
        public ConsultarRpsServicoPrestadoResponse(tcRetornoNota RetornoNota, tcEstruturaDescricaoErros[] Mensagens) {
            this.RetornoNota = RetornoNota;
            this.Mensagens = Mensagens;
        }
    }
}
