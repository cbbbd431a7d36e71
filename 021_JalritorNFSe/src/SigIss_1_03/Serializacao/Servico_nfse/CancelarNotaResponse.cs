namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelarNotaResponse", WrapperNamespace="http://iss.londrina.pr.gov.br/ws/v1_03", IsWrapped=true)]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="CancelarNotaResponse", Namespace="http://iss.londrina.pr.gov.br/ws/v1_03")]
    public class CancelarNotaResponse {
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RetornoNota", Namespace="")]
        public tcRetornoNota RetornoNota;
        
        [System.Xml.Serialization.XmlArrayAttribute(ElementName="Mensagens", Namespace="")]
        [System.Xml.Serialization.XmlArrayItemAttribute("item", Namespace="")]
        public tcEstruturaDescricaoErros[] Mensagens;
        
        public CancelarNotaResponse() {
        }
        
        public CancelarNotaResponse(tcRetornoNota RetornoNota, tcEstruturaDescricaoErros[] Mensagens) {
            this.RetornoNota = RetornoNota;
            this.Mensagens = Mensagens;
        }
    }
}
