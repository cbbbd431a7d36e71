namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarCadastroContribuinteResponse", WrapperNamespace="http://iss.londrina.pr.gov.br/ws/v1_03", IsWrapped=true)]
    public class ConsultarCadastroContribuinteResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public string RetornoCadastro;
        
        [System.Xml.Serialization.XmlArrayAttribute(ElementName="Mensagens", Namespace="")]
        [System.Xml.Serialization.XmlArrayItemAttribute("item", Namespace="")]
        public tcEstruturaDescricaoErros[] Mensagens;
        
        public ConsultarCadastroContribuinteResponse() {
        }
        
        public ConsultarCadastroContribuinteResponse(string RetornoCadastro, tcEstruturaDescricaoErros[] Mensagens) {
            this.RetornoCadastro = RetornoCadastro;
            this.Mensagens = Mensagens;
        }
    }
}
