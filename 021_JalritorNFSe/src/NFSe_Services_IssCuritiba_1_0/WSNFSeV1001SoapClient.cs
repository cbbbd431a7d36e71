namespace Jalritor.NFS_e.NFSe_Services_IssCuritiba_1_0 {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class WSNFSeV1001SoapClient : System.ServiceModel.ClientBase<WSNFSeV1001Soap>, WSNFSeV1001Soap {
        
        public WSNFSeV1001SoapClient() {
        }
        
        public WSNFSeV1001SoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public WSNFSeV1001SoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public WSNFSeV1001SoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public WSNFSeV1001SoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public CancelarLoteNfseResposta CancelarLoteNfse(CancelarLoteNfseEnvio CancelarLoteNfseEnvio) {
            return base.Channel.CancelarLoteNfse(CancelarLoteNfseEnvio);
        }
        
        public System.Threading.Tasks.Task<CancelarLoteNfseResposta> CancelarLoteNfseAsync(CancelarLoteNfseEnvio CancelarLoteNfseEnvio) {
            return base.Channel.CancelarLoteNfseAsync(CancelarLoteNfseEnvio);
        }
        
        public CancelarLoteRpsResposta CancelarLoteRps(CancelarLoteRpsEnvio CancelarLoteRpsEnvio) {
            return base.Channel.CancelarLoteRps(CancelarLoteRpsEnvio);
        }
        
        public System.Threading.Tasks.Task<CancelarLoteRpsResposta> CancelarLoteRpsAsync(CancelarLoteRpsEnvio CancelarLoteRpsEnvio) {
            return base.Channel.CancelarLoteRpsAsync(CancelarLoteRpsEnvio);
        }
        
        public EnviarLoteRpsResposta RecepcionarLoteRps(EnviarLoteRpsEnvio EnviarLoteRpsEnvio) {
            return base.Channel.RecepcionarLoteRps(EnviarLoteRpsEnvio);
        }
        
        public System.Threading.Tasks.Task<EnviarLoteRpsResposta> RecepcionarLoteRpsAsync(EnviarLoteRpsEnvio EnviarLoteRpsEnvio) {
            return base.Channel.RecepcionarLoteRpsAsync(EnviarLoteRpsEnvio);
        }
        
        public ConsultarSituacaoLoteRpsResposta ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRpsEnvio ConsultarSituacaoLoteRpsEnvio) {
            return base.Channel.ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRpsEnvio);
        }
        
        public System.Threading.Tasks.Task<ConsultarSituacaoLoteRpsResposta> ConsultarSituacaoLoteRpsAsync(ConsultarSituacaoLoteRpsEnvio ConsultarSituacaoLoteRpsEnvio) {
            return base.Channel.ConsultarSituacaoLoteRpsAsync(ConsultarSituacaoLoteRpsEnvio);
        }
        
        public ConsultarNfseRpsResposta ConsultarNfsePorRps(ConsultarNfseRpsEnvio ConsultarNfseRpsEnvio) {
            return base.Channel.ConsultarNfsePorRps(ConsultarNfseRpsEnvio);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseRpsResposta> ConsultarNfsePorRpsAsync(ConsultarNfseRpsEnvio ConsultarNfseRpsEnvio) {
            return base.Channel.ConsultarNfsePorRpsAsync(ConsultarNfseRpsEnvio);
        }
        
        public ConsultarNfseResposta ConsultarNfse(ConsultarNfseEnvio ConsultarNfseEnvio) {
            return base.Channel.ConsultarNfse(ConsultarNfseEnvio);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseResposta> ConsultarNfseAsync(ConsultarNfseEnvio ConsultarNfseEnvio) {
            return base.Channel.ConsultarNfseAsync(ConsultarNfseEnvio);
        }
        
        public ConsultarLoteRpsResposta ConsultarLoteRps(ConsultarLoteRpsEnvio ConsultarLoteRpsEnvio) {
            return base.Channel.ConsultarLoteRps(ConsultarLoteRpsEnvio);
        }
        
        public System.Threading.Tasks.Task<ConsultarLoteRpsResposta> ConsultarLoteRpsAsync(ConsultarLoteRpsEnvio ConsultarLoteRpsEnvio) {
            return base.Channel.ConsultarLoteRpsAsync(ConsultarLoteRpsEnvio);
        }
        
        public CancelarNfseResposta CancelarNfse(CancelarNfseEnvio CancelarNfseEnvio) {
            return base.Channel.CancelarNfse(CancelarNfseEnvio);
        }
        
        public System.Threading.Tasks.Task<CancelarNfseResposta> CancelarNfseAsync(CancelarNfseEnvio CancelarNfseEnvio) {
            return base.Channel.CancelarNfseAsync(CancelarNfseEnvio);
        }
        
        public ListaMensagemRetorno ValidarXml(string xml) {
            return base.Channel.ValidarXml(xml);
        }
        
        public System.Threading.Tasks.Task<ListaMensagemRetorno> ValidarXmlAsync(string xml) {
            return base.Channel.ValidarXmlAsync(xml);
        }
        
        public string RecepcionarXml(string metodo, string xml) {
            return base.Channel.RecepcionarXml(metodo, xml);
        }
        
        public System.Threading.Tasks.Task<string> RecepcionarXmlAsync(string metodo, string xml) {
            return base.Channel.RecepcionarXmlAsync(metodo, xml);
        }
    }
}
