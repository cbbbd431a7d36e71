namespace Jalritor.NFS_e.NFSe_Services_Publica_1_0 {
    [System.Diagnostics.DebuggerStepThrough]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class ServicesClient : System.ServiceModel.ClientBase<Services>, Services {
        
        public ServicesClient() {
        }
        
        public ServicesClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public ServicesClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ServicesClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ServicesClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public string CancelarNfse(string XML) {
            return base.Channel.CancelarNfse(XML);
        }
        
        public string RecepcionarLoteRps(string XML) {
            return base.Channel.RecepcionarLoteRps(XML);
        }
        
        public string ConsultarSituacaoLoteRps(string XML) {
            return base.Channel.ConsultarSituacaoLoteRps(XML);
        }
        
        public string ConsultarNfsePorRps(string XML) {
            return base.Channel.ConsultarNfsePorRps(XML);
        }
        
        public string ConsultarLoteRps(string XML) {
            return base.Channel.ConsultarLoteRps(XML);
        }
        
        public string ConsultarNfseFaixa(string XML) {
            return base.Channel.ConsultarNfseFaixa(XML);
        }
        
        public string SubstituirNfse(string XML) {
            return base.Channel.SubstituirNfse(XML);
        }
        
        public string RecepcionarLoteDir(string XML) {
            return base.Channel.RecepcionarLoteDir(XML);
        }
        
        public string ConsultarSituacaoLoteDir(string XML) {
            return base.Channel.ConsultarSituacaoLoteDir(XML);
        }
        
        public string ConsultarLoteDir(string XML) {
            return base.Channel.ConsultarLoteDir(XML);
        }
        
        public string ConsultarDirFaixa(string XML) {
            return base.Channel.ConsultarDirFaixa(XML);
        }
        
        public string ConsultarDirEnvio(string XML) {
            return base.Channel.ConsultarDirEnvio(XML);
        }
        
        public string CancelarDirEnvio(string XML) {
            return base.Channel.CancelarDirEnvio(XML);
        }
        
        public string CartaCorrecaoNfseEnvio(string XML) {
            return base.Channel.CartaCorrecaoNfseEnvio(XML);
        }
        
        public string ConsultarNfseRecebida(string XML) {
            return base.Channel.ConsultarNfseRecebida(XML);
        }
        
        public string GerarNfse(string XML) {
            return base.Channel.GerarNfse(XML);
        }
    }
}
