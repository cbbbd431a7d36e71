namespace Jalritor.NFS_e.NFSe_Services_Safeweb_2_0 {
    [System.Diagnostics.DebuggerStepThrough]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class NfseWebServiceSoapClient : System.ServiceModel.ClientBase<NfseWebServiceSoap>, NfseWebServiceSoap {
        
        public NfseWebServiceSoapClient() {
        }
        
        public NfseWebServiceSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public NfseWebServiceSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NfseWebServiceSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NfseWebServiceSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public void RecepcionarLoteRps100(string cabecalho, string enviarLoteRpsEnvio) {
            base.Channel.RecepcionarLoteRps100(cabecalho, enviarLoteRpsEnvio);
        }
        
        public System.Threading.Tasks.Task RecepcionarLoteRps100Async(string cabecalho, string enviarLoteRpsEnvio) {
            return base.Channel.RecepcionarLoteRps100Async(cabecalho, enviarLoteRpsEnvio);
        }
        
        public string RecepcionarLoteRps(string cabecalho, string enviarLoteRpsEnvio) {
            return base.Channel.RecepcionarLoteRps(cabecalho, enviarLoteRpsEnvio);
        }
        
        public System.Threading.Tasks.Task<string> RecepcionarLoteRpsAsync(string cabecalho, string enviarLoteRpsEnvio) {
            return base.Channel.RecepcionarLoteRpsAsync(cabecalho, enviarLoteRpsEnvio);
        }
        
        public string ConsultarLoteRps(string cabecalho, string consultarLoteRpsEnvio) {
            return base.Channel.ConsultarLoteRps(cabecalho, consultarLoteRpsEnvio);
        }
        
        public System.Threading.Tasks.Task<string> ConsultarLoteRpsAsync(string cabecalho, string consultarLoteRpsEnvio) {
            return base.Channel.ConsultarLoteRpsAsync(cabecalho, consultarLoteRpsEnvio);
        }
        
        public string ConsultarNfsePorRps(string cabecalho, string consultarNfseRpsEnvio) {
            return base.Channel.ConsultarNfsePorRps(cabecalho, consultarNfseRpsEnvio);
        }
        
        public System.Threading.Tasks.Task<string> ConsultarNfsePorRpsAsync(string cabecalho, string consultarNfseRpsEnvio) {
            return base.Channel.ConsultarNfsePorRpsAsync(cabecalho, consultarNfseRpsEnvio);
        }
        
        public string ConsultarNfseFaixa(string cabecalho, string consultarNfseFaixaEnvio) {
            return base.Channel.ConsultarNfseFaixa(cabecalho, consultarNfseFaixaEnvio);
        }
        
        public System.Threading.Tasks.Task<string> ConsultarNfseFaixaAsync(string cabecalho, string consultarNfseFaixaEnvio) {
            return base.Channel.ConsultarNfseFaixaAsync(cabecalho, consultarNfseFaixaEnvio);
        }
        
        public string CancelarNfse(string cabecalho, string cancelarNfseEnvio) {
            return base.Channel.CancelarNfse(cabecalho, cancelarNfseEnvio);
        }
        
        public System.Threading.Tasks.Task<string> CancelarNfseAsync(string cabecalho, string cancelarNfseEnvio) {
            return base.Channel.CancelarNfseAsync(cabecalho, cancelarNfseEnvio);
        }
        
        public string SubstituirNfse(string cabecalho, string substituirNfseEnvio) {
            return base.Channel.SubstituirNfse(cabecalho, substituirNfseEnvio);
        }
        
        public System.Threading.Tasks.Task<string> SubstituirNfseAsync(string cabecalho, string substituirNfseEnvio) {
            return base.Channel.SubstituirNfseAsync(cabecalho, substituirNfseEnvio);
        }
        
        public string AssinaDados(string XML) {
            return base.Channel.AssinaDados(XML);
        }
        
        public System.Threading.Tasks.Task<string> AssinaDadosAsync(string XML) {
            return base.Channel.AssinaDadosAsync(XML);
        }
        
        public string ConsultaListaLoteRpsResposta(string cabecalho, string periodo) {
            return base.Channel.ConsultaListaLoteRpsResposta(cabecalho, periodo);
        }
        
        public System.Threading.Tasks.Task<string> ConsultaListaLoteRpsRespostaAsync(string cabecalho, string periodo) {
            return base.Channel.ConsultaListaLoteRpsRespostaAsync(cabecalho, periodo);
        }
        
        public string ConsultaConfiguracaoPrefeitura(string cabecalho) {
            return base.Channel.ConsultaConfiguracaoPrefeitura(cabecalho);
        }
        
        public System.Threading.Tasks.Task<string> ConsultaConfiguracaoPrefeituraAsync(string cabecalho) {
            return base.Channel.ConsultaConfiguracaoPrefeituraAsync(cabecalho);
        }
        
        public string ConsultaPrestador(string cabecalho) {
            return base.Channel.ConsultaPrestador(cabecalho);
        }
        
        public System.Threading.Tasks.Task<string> ConsultaPrestadorAsync(string cabecalho) {
            return base.Channel.ConsultaPrestadorAsync(cabecalho);
        }
        
        public string ConsultaListaItemServicoPrefeitura(string cabecalho) {
            return base.Channel.ConsultaListaItemServicoPrefeitura(cabecalho);
        }
        
        public System.Threading.Tasks.Task<string> ConsultaListaItemServicoPrefeituraAsync(string cabecalho) {
            return base.Channel.ConsultaListaItemServicoPrefeituraAsync(cabecalho);
        }
        
        public string ConsultaListaExigibilidadePrefeitura(string cabecalho) {
            return base.Channel.ConsultaListaExigibilidadePrefeitura(cabecalho);
        }
        
        public System.Threading.Tasks.Task<string> ConsultaListaExigibilidadePrefeituraAsync(string cabecalho) {
            return base.Channel.ConsultaListaExigibilidadePrefeituraAsync(cabecalho);
        }
        
        public string ConsultaListaCnaePrefeitura(string cabecalho) {
            return base.Channel.ConsultaListaCnaePrefeitura(cabecalho);
        }
        
        public System.Threading.Tasks.Task<string> ConsultaListaCnaePrefeituraAsync(string cabecalho) {
            return base.Channel.ConsultaListaCnaePrefeituraAsync(cabecalho);
        }
        
        public string ConsultaListaRegimeEspecialPrefeitura(string cabecalho) {
            return base.Channel.ConsultaListaRegimeEspecialPrefeitura(cabecalho);
        }
        
        public System.Threading.Tasks.Task<string> ConsultaListaRegimeEspecialPrefeituraAsync(string cabecalho) {
            return base.Channel.ConsultaListaRegimeEspecialPrefeituraAsync(cabecalho);
        }
        
        public string ConsultaListaMensagemRetorno(string cabecalho) {
            return base.Channel.ConsultaListaMensagemRetorno(cabecalho);
        }
        
        public System.Threading.Tasks.Task<string> ConsultaListaMensagemRetornoAsync(string cabecalho) {
            return base.Channel.ConsultaListaMensagemRetornoAsync(cabecalho);
        }
    }
}
