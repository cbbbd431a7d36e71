namespace Jalritor.NFS_e.NFSe_Services_IssWeb_2_01 {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class IssWebWSClient : System.ServiceModel.ClientBase<IssWebWS>, IssWebWS {
        
        public IssWebWSClient() {
        }
        
        public IssWebWSClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public IssWebWSClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public IssWebWSClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public IssWebWSClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        consultarNfseServicoTomadoResponse IssWebWS.consultarNfseServicoTomado(consultarNfseServicoTomado request) {
            return base.Channel.consultarNfseServicoTomado(request);
        }
        
        public ConsultarNfseServicoTomadoResposta consultarNfseServicoTomado(ConsultarNfseServicoTomadoEnvio ConsultarNfseServicoTomadoEnvio, string username, string password) {
            consultarNfseServicoTomado inValue = new consultarNfseServicoTomado();
            inValue.ConsultarNfseServicoTomadoEnvio = ConsultarNfseServicoTomadoEnvio;
            inValue.username = username;
            inValue.password = password;
            consultarNfseServicoTomadoResponse retVal = ((IssWebWS)(this)).consultarNfseServicoTomado(inValue);
            return retVal.ConsultarNfseServicoTomadoResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<consultarNfseServicoTomadoResponse> IssWebWS.consultarNfseServicoTomadoAsync(consultarNfseServicoTomado request) {
            return base.Channel.consultarNfseServicoTomadoAsync(request);
        }
        
        public System.Threading.Tasks.Task<consultarNfseServicoTomadoResponse> consultarNfseServicoTomadoAsync(ConsultarNfseServicoTomadoEnvio ConsultarNfseServicoTomadoEnvio, string username, string password) {
            consultarNfseServicoTomado inValue = new consultarNfseServicoTomado();
            inValue.ConsultarNfseServicoTomadoEnvio = ConsultarNfseServicoTomadoEnvio;
            inValue.username = username;
            inValue.password = password;
            return ((IssWebWS)(this)).consultarNfseServicoTomadoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        consultarNfsePorRpsResponse IssWebWS.consultarNfsePorRps(consultarNfsePorRps request) {
            return base.Channel.consultarNfsePorRps(request);
        }
        
        public ConsultarNfseRpsResposta consultarNfsePorRps(ConsultarNfseRpsEnvio ConsultarNfseRpsEnvio, string username, string password) {
            consultarNfsePorRps inValue = new consultarNfsePorRps();
            inValue.ConsultarNfseRpsEnvio = ConsultarNfseRpsEnvio;
            inValue.username = username;
            inValue.password = password;
            consultarNfsePorRpsResponse retVal = ((IssWebWS)(this)).consultarNfsePorRps(inValue);
            return retVal.ConsultarNfseRpsResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<consultarNfsePorRpsResponse> IssWebWS.consultarNfsePorRpsAsync(consultarNfsePorRps request) {
            return base.Channel.consultarNfsePorRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<consultarNfsePorRpsResponse> consultarNfsePorRpsAsync(ConsultarNfseRpsEnvio ConsultarNfseRpsEnvio, string username, string password) {
            consultarNfsePorRps inValue = new consultarNfsePorRps();
            inValue.ConsultarNfseRpsEnvio = ConsultarNfseRpsEnvio;
            inValue.username = username;
            inValue.password = password;
            return ((IssWebWS)(this)).consultarNfsePorRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        recepcionarLoteRpsResponse IssWebWS.recepcionarLoteRps(recepcionarLoteRps request) {
            return base.Channel.recepcionarLoteRps(request);
        }
        
        public EnviarLoteRpsResposta recepcionarLoteRps(EnviarLoteRpsEnvio EnviarLoteRpsEnvio, string username, string password) {
            recepcionarLoteRps inValue = new recepcionarLoteRps();
            inValue.EnviarLoteRpsEnvio = EnviarLoteRpsEnvio;
            inValue.username = username;
            inValue.password = password;
            recepcionarLoteRpsResponse retVal = ((IssWebWS)(this)).recepcionarLoteRps(inValue);
            return retVal.EnviarLoteRpsResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<recepcionarLoteRpsResponse> IssWebWS.recepcionarLoteRpsAsync(recepcionarLoteRps request) {
            return base.Channel.recepcionarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<recepcionarLoteRpsResponse> recepcionarLoteRpsAsync(EnviarLoteRpsEnvio EnviarLoteRpsEnvio, string username, string password) {
            recepcionarLoteRps inValue = new recepcionarLoteRps();
            inValue.EnviarLoteRpsEnvio = EnviarLoteRpsEnvio;
            inValue.username = username;
            inValue.password = password;
            return ((IssWebWS)(this)).recepcionarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        consultarNfseServicoPrestadoResponse IssWebWS.consultarNfseServicoPrestado(consultarNfseServicoPrestado request) {
            return base.Channel.consultarNfseServicoPrestado(request);
        }
        
        public ConsultarNfseServicoPrestadoResposta consultarNfseServicoPrestado(ConsultarNfseServicoPrestadoEnvio ConsultarNfseServicoPrestadoEnvio, string username, string password) {
            consultarNfseServicoPrestado inValue = new consultarNfseServicoPrestado();
            inValue.ConsultarNfseServicoPrestadoEnvio = ConsultarNfseServicoPrestadoEnvio;
            inValue.username = username;
            inValue.password = password;
            consultarNfseServicoPrestadoResponse retVal = ((IssWebWS)(this)).consultarNfseServicoPrestado(inValue);
            return retVal.ConsultarNfseServicoPrestadoResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<consultarNfseServicoPrestadoResponse> IssWebWS.consultarNfseServicoPrestadoAsync(consultarNfseServicoPrestado request) {
            return base.Channel.consultarNfseServicoPrestadoAsync(request);
        }
        
        public System.Threading.Tasks.Task<consultarNfseServicoPrestadoResponse> consultarNfseServicoPrestadoAsync(ConsultarNfseServicoPrestadoEnvio ConsultarNfseServicoPrestadoEnvio, string username, string password) {
            consultarNfseServicoPrestado inValue = new consultarNfseServicoPrestado();
            inValue.ConsultarNfseServicoPrestadoEnvio = ConsultarNfseServicoPrestadoEnvio;
            inValue.username = username;
            inValue.password = password;
            return ((IssWebWS)(this)).consultarNfseServicoPrestadoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        gerarNfseResponse IssWebWS.gerarNfse(gerarNfse request) {
            return base.Channel.gerarNfse(request);
        }
        
        public GerarNfseResposta gerarNfse(GerarNfseEnvio GerarNfseEnvio, string username, string password) {
            gerarNfse inValue = new gerarNfse();
            inValue.GerarNfseEnvio = GerarNfseEnvio;
            inValue.username = username;
            inValue.password = password;
            gerarNfseResponse retVal = ((IssWebWS)(this)).gerarNfse(inValue);
            return retVal.GerarNfseResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<gerarNfseResponse> IssWebWS.gerarNfseAsync(gerarNfse request) {
            return base.Channel.gerarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<gerarNfseResponse> gerarNfseAsync(GerarNfseEnvio GerarNfseEnvio, string username, string password) {
            gerarNfse inValue = new gerarNfse();
            inValue.GerarNfseEnvio = GerarNfseEnvio;
            inValue.username = username;
            inValue.password = password;
            return ((IssWebWS)(this)).gerarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        cancelarNfseResponse IssWebWS.cancelarNfse(cancelarNfse request) {
            return base.Channel.cancelarNfse(request);
        }
        
        public CancelarNfseResposta cancelarNfse(CancelarNfseEnvio CancelarNfseEnvio, string username, string password) {
            cancelarNfse inValue = new cancelarNfse();
            inValue.CancelarNfseEnvio = CancelarNfseEnvio;
            inValue.username = username;
            inValue.password = password;
            cancelarNfseResponse retVal = ((IssWebWS)(this)).cancelarNfse(inValue);
            return retVal.CancelarNfseResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<cancelarNfseResponse> IssWebWS.cancelarNfseAsync(cancelarNfse request) {
            return base.Channel.cancelarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<cancelarNfseResponse> cancelarNfseAsync(CancelarNfseEnvio CancelarNfseEnvio, string username, string password) {
            cancelarNfse inValue = new cancelarNfse();
            inValue.CancelarNfseEnvio = CancelarNfseEnvio;
            inValue.username = username;
            inValue.password = password;
            return ((IssWebWS)(this)).cancelarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        substituirNfseResponse IssWebWS.substituirNfse(substituirNfse request) {
            return base.Channel.substituirNfse(request);
        }
        
        public SubstituirNfseResposta substituirNfse(SubstituirNfseEnvio SubstituirNfseEnvio, string username, string password) {
            substituirNfse inValue = new substituirNfse();
            inValue.SubstituirNfseEnvio = SubstituirNfseEnvio;
            inValue.username = username;
            inValue.password = password;
            substituirNfseResponse retVal = ((IssWebWS)(this)).substituirNfse(inValue);
            return retVal.SubstituirNfseResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<substituirNfseResponse> IssWebWS.substituirNfseAsync(substituirNfse request) {
            return base.Channel.substituirNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<substituirNfseResponse> substituirNfseAsync(SubstituirNfseEnvio SubstituirNfseEnvio, string username, string password) {
            substituirNfse inValue = new substituirNfse();
            inValue.SubstituirNfseEnvio = SubstituirNfseEnvio;
            inValue.username = username;
            inValue.password = password;
            return ((IssWebWS)(this)).substituirNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        consultarLoteRpsResponse IssWebWS.consultarLoteRps(consultarLoteRps request) {
            return base.Channel.consultarLoteRps(request);
        }
        
        public ConsultarLoteRpsResposta consultarLoteRps(ConsultarLoteRpsEnvio ConsultarLoteRpsEnvio, string username, string password) {
            consultarLoteRps inValue = new consultarLoteRps();
            inValue.ConsultarLoteRpsEnvio = ConsultarLoteRpsEnvio;
            inValue.username = username;
            inValue.password = password;
            consultarLoteRpsResponse retVal = ((IssWebWS)(this)).consultarLoteRps(inValue);
            return retVal.ConsultarLoteRpsResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<consultarLoteRpsResponse> IssWebWS.consultarLoteRpsAsync(consultarLoteRps request) {
            return base.Channel.consultarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<consultarLoteRpsResponse> consultarLoteRpsAsync(ConsultarLoteRpsEnvio ConsultarLoteRpsEnvio, string username, string password) {
            consultarLoteRps inValue = new consultarLoteRps();
            inValue.ConsultarLoteRpsEnvio = ConsultarLoteRpsEnvio;
            inValue.username = username;
            inValue.password = password;
            return ((IssWebWS)(this)).consultarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        recepcionarLoteRpsSincronoResponse IssWebWS.recepcionarLoteRpsSincrono(recepcionarLoteRpsSincrono request) {
            return base.Channel.recepcionarLoteRpsSincrono(request);
        }
        
        public EnviarLoteRpsSincronoResposta recepcionarLoteRpsSincrono(EnviarLoteRpsSincronoEnvio EnviarLoteRpsSincronoEnvio, string username, string password) {
            recepcionarLoteRpsSincrono inValue = new recepcionarLoteRpsSincrono();
            inValue.EnviarLoteRpsSincronoEnvio = EnviarLoteRpsSincronoEnvio;
            inValue.username = username;
            inValue.password = password;
            recepcionarLoteRpsSincronoResponse retVal = ((IssWebWS)(this)).recepcionarLoteRpsSincrono(inValue);
            return retVal.EnviarLoteRpsSincronoResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<recepcionarLoteRpsSincronoResponse> IssWebWS.recepcionarLoteRpsSincronoAsync(recepcionarLoteRpsSincrono request) {
            return base.Channel.recepcionarLoteRpsSincronoAsync(request);
        }
        
        public System.Threading.Tasks.Task<recepcionarLoteRpsSincronoResponse> recepcionarLoteRpsSincronoAsync(EnviarLoteRpsSincronoEnvio EnviarLoteRpsSincronoEnvio, string username, string password) {
            recepcionarLoteRpsSincrono inValue = new recepcionarLoteRpsSincrono();
            inValue.EnviarLoteRpsSincronoEnvio = EnviarLoteRpsSincronoEnvio;
            inValue.username = username;
            inValue.password = password;
            return ((IssWebWS)(this)).recepcionarLoteRpsSincronoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        consultarNfsePorFaixaResponse IssWebWS.consultarNfsePorFaixa(consultarNfsePorFaixa request) {
            return base.Channel.consultarNfsePorFaixa(request);
        }
        
        public ConsultarNfseFaixaResposta consultarNfsePorFaixa(ConsultarNfseFaixaEnvio ConsultarNfseFaixaEnvio, string username, string password) {
            consultarNfsePorFaixa inValue = new consultarNfsePorFaixa();
            inValue.ConsultarNfseFaixaEnvio = ConsultarNfseFaixaEnvio;
            inValue.username = username;
            inValue.password = password;
            consultarNfsePorFaixaResponse retVal = ((IssWebWS)(this)).consultarNfsePorFaixa(inValue);
            return retVal.ConsultarNfseFaixaResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<consultarNfsePorFaixaResponse> IssWebWS.consultarNfsePorFaixaAsync(consultarNfsePorFaixa request) {
            return base.Channel.consultarNfsePorFaixaAsync(request);
        }
        
        public System.Threading.Tasks.Task<consultarNfsePorFaixaResponse> consultarNfsePorFaixaAsync(ConsultarNfseFaixaEnvio ConsultarNfseFaixaEnvio, string username, string password) {
            consultarNfsePorFaixa inValue = new consultarNfsePorFaixa();
            inValue.ConsultarNfseFaixaEnvio = ConsultarNfseFaixaEnvio;
            inValue.username = username;
            inValue.password = password;
            return ((IssWebWS)(this)).consultarNfsePorFaixaAsync(inValue);
        }
    }
}
