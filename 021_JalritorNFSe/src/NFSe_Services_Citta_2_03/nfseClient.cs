namespace Jalritor.NFS_e.NFSe_Services_Citta_2_03 {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class nfseClient : System.ServiceModel.ClientBase<nfse>, nfse {
        
        public nfseClient() {
        }
        
        public nfseClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public nfseClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public nfseClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public nfseClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CancelarNfseResponse1 nfse.CancelarNfse(CancelarNfseRequest request) {
            return base.Channel.CancelarNfse(request);
        }
        
        public CancelarNfseResponse CancelarNfse(cancelarNfseEnvio CancelarNfseEnvio) {
            CancelarNfseRequest inValue = new CancelarNfseRequest();
            inValue.CancelarNfseEnvio = CancelarNfseEnvio;
            CancelarNfseResponse1 retVal = ((nfse)(this)).CancelarNfse(inValue);
            return retVal.CancelarNfseResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CancelarNfseResponse1> nfse.CancelarNfseAsync(CancelarNfseRequest request) {
            return base.Channel.CancelarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<CancelarNfseResponse1> CancelarNfseAsync(cancelarNfseEnvio CancelarNfseEnvio) {
            CancelarNfseRequest inValue = new CancelarNfseRequest();
            inValue.CancelarNfseEnvio = CancelarNfseEnvio;
            return ((nfse)(this)).CancelarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarLoteRpsResponse nfse.ConsultarLoteRps(ConsultarLoteRpsRequest request) {
            return base.Channel.ConsultarLoteRps(request);
        }
        
        public consultarLoteRpsResposta ConsultarLoteRps(consultarLoteRpsEnvio ConsultarLoteRpsEnvio) {
            ConsultarLoteRpsRequest inValue = new ConsultarLoteRpsRequest();
            inValue.ConsultarLoteRpsEnvio = ConsultarLoteRpsEnvio;
            ConsultarLoteRpsResponse retVal = ((nfse)(this)).ConsultarLoteRps(inValue);
            return retVal.ConsultarLoteRpsResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarLoteRpsResponse> nfse.ConsultarLoteRpsAsync(ConsultarLoteRpsRequest request) {
            return base.Channel.ConsultarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarLoteRpsResponse> ConsultarLoteRpsAsync(consultarLoteRpsEnvio ConsultarLoteRpsEnvio) {
            ConsultarLoteRpsRequest inValue = new ConsultarLoteRpsRequest();
            inValue.ConsultarLoteRpsEnvio = ConsultarLoteRpsEnvio;
            return ((nfse)(this)).ConsultarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseServicoPrestadoResponse nfse.ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestadoRequest request) {
            return base.Channel.ConsultarNfseServicoPrestado(request);
        }
        
        public consultarNfseServicoPrestadoResposta ConsultarNfseServicoPrestado(consultarNfseServicoPrestadoEnvio ConsultarNfseServicoPrestadoEnvio) {
            ConsultarNfseServicoPrestadoRequest inValue = new ConsultarNfseServicoPrestadoRequest();
            inValue.ConsultarNfseServicoPrestadoEnvio = ConsultarNfseServicoPrestadoEnvio;
            ConsultarNfseServicoPrestadoResponse retVal = ((nfse)(this)).ConsultarNfseServicoPrestado(inValue);
            return retVal.ConsultarNfseServicoPrestadoResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseServicoPrestadoResponse> nfse.ConsultarNfseServicoPrestadoAsync(ConsultarNfseServicoPrestadoRequest request) {
            return base.Channel.ConsultarNfseServicoPrestadoAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseServicoPrestadoResponse> ConsultarNfseServicoPrestadoAsync(consultarNfseServicoPrestadoEnvio ConsultarNfseServicoPrestadoEnvio) {
            ConsultarNfseServicoPrestadoRequest inValue = new ConsultarNfseServicoPrestadoRequest();
            inValue.ConsultarNfseServicoPrestadoEnvio = ConsultarNfseServicoPrestadoEnvio;
            return ((nfse)(this)).ConsultarNfseServicoPrestadoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseServicoTomadoResponse nfse.ConsultarNfseServicoTomado(ConsultarNfseServicoTomadoRequest request) {
            return base.Channel.ConsultarNfseServicoTomado(request);
        }
        
        public ConsultarNfseServicoTomadoResposta ConsultarNfseServicoTomado(consultarNfseServicoTomadoEnvio ConsultarNfseServicoTomadoEnvio) {
            ConsultarNfseServicoTomadoRequest inValue = new ConsultarNfseServicoTomadoRequest();
            inValue.ConsultarNfseServicoTomadoEnvio = ConsultarNfseServicoTomadoEnvio;
            ConsultarNfseServicoTomadoResponse retVal = ((nfse)(this)).ConsultarNfseServicoTomado(inValue);
            return retVal.ConsultarNfseServicoTomadoResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseServicoTomadoResponse> nfse.ConsultarNfseServicoTomadoAsync(ConsultarNfseServicoTomadoRequest request) {
            return base.Channel.ConsultarNfseServicoTomadoAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseServicoTomadoResponse> ConsultarNfseServicoTomadoAsync(consultarNfseServicoTomadoEnvio ConsultarNfseServicoTomadoEnvio) {
            ConsultarNfseServicoTomadoRequest inValue = new ConsultarNfseServicoTomadoRequest();
            inValue.ConsultarNfseServicoTomadoEnvio = ConsultarNfseServicoTomadoEnvio;
            return ((nfse)(this)).ConsultarNfseServicoTomadoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorFaixaResponse nfse.ConsultarNfsePorFaixa(ConsultarNfsePorFaixaRequest request) {
            return base.Channel.ConsultarNfsePorFaixa(request);
        }
        
        public ConsultarNfseFaixaResposta ConsultarNfsePorFaixa(consultarNfseFaixaEnvio ConsultarNfsePorFaixaEnvio) {
            ConsultarNfsePorFaixaRequest inValue = new ConsultarNfsePorFaixaRequest();
            inValue.ConsultarNfsePorFaixaEnvio = ConsultarNfsePorFaixaEnvio;
            ConsultarNfsePorFaixaResponse retVal = ((nfse)(this)).ConsultarNfsePorFaixa(inValue);
            return retVal.ConsultarNfsePorFaixaResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfsePorFaixaResponse> nfse.ConsultarNfsePorFaixaAsync(ConsultarNfsePorFaixaRequest request) {
            return base.Channel.ConsultarNfsePorFaixaAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfsePorFaixaResponse> ConsultarNfsePorFaixaAsync(consultarNfseFaixaEnvio ConsultarNfsePorFaixaEnvio) {
            ConsultarNfsePorFaixaRequest inValue = new ConsultarNfsePorFaixaRequest();
            inValue.ConsultarNfsePorFaixaEnvio = ConsultarNfsePorFaixaEnvio;
            return ((nfse)(this)).ConsultarNfsePorFaixaAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorRpsResponse nfse.ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request) {
            return base.Channel.ConsultarNfsePorRps(request);
        }
        
        public consultarNfsePorRpsResposta ConsultarNfsePorRps(ConsultarNfseRpsEnvio ConsultarNfseRpsEnvio) {
            ConsultarNfsePorRpsRequest inValue = new ConsultarNfsePorRpsRequest();
            inValue.ConsultarNfseRpsEnvio = ConsultarNfseRpsEnvio;
            ConsultarNfsePorRpsResponse retVal = ((nfse)(this)).ConsultarNfsePorRps(inValue);
            return retVal.ConsultarNfsePorRpsResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> nfse.ConsultarNfsePorRpsAsync(ConsultarNfsePorRpsRequest request) {
            return base.Channel.ConsultarNfsePorRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(ConsultarNfseRpsEnvio ConsultarNfseRpsEnvio) {
            ConsultarNfsePorRpsRequest inValue = new ConsultarNfsePorRpsRequest();
            inValue.ConsultarNfseRpsEnvio = ConsultarNfseRpsEnvio;
            return ((nfse)(this)).ConsultarNfsePorRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RecepcionarLoteRpsResponse nfse.RecepcionarLoteRps(RecepcionarLoteRpsRequest request) {
            return base.Channel.RecepcionarLoteRps(request);
        }
        
        public enviarLoteRpsResposta RecepcionarLoteRps(enviarLoteRpsEnvio RecepcionarLoteRpsEnvio) {
            RecepcionarLoteRpsRequest inValue = new RecepcionarLoteRpsRequest();
            inValue.RecepcionarLoteRpsEnvio = RecepcionarLoteRpsEnvio;
            RecepcionarLoteRpsResponse retVal = ((nfse)(this)).RecepcionarLoteRps(inValue);
            return retVal.RecepcionarLoteRpsEnvio1;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RecepcionarLoteRpsResponse> nfse.RecepcionarLoteRpsAsync(RecepcionarLoteRpsRequest request) {
            return base.Channel.RecepcionarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<RecepcionarLoteRpsResponse> RecepcionarLoteRpsAsync(enviarLoteRpsEnvio RecepcionarLoteRpsEnvio) {
            RecepcionarLoteRpsRequest inValue = new RecepcionarLoteRpsRequest();
            inValue.RecepcionarLoteRpsEnvio = RecepcionarLoteRpsEnvio;
            return ((nfse)(this)).RecepcionarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GerarNfseResponse nfse.GerarNfse(GerarNfseRequest request) {
            return base.Channel.GerarNfse(request);
        }
        
        public gerarNfseResposta GerarNfse(gerarNfseEnvio GerarNfseEnvio) {
            GerarNfseRequest inValue = new GerarNfseRequest();
            inValue.GerarNfseEnvio = GerarNfseEnvio;
            GerarNfseResponse retVal = ((nfse)(this)).GerarNfse(inValue);
            return retVal.GerarNfseResponse1;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GerarNfseResponse> nfse.GerarNfseAsync(GerarNfseRequest request) {
            return base.Channel.GerarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<GerarNfseResponse> GerarNfseAsync(gerarNfseEnvio GerarNfseEnvio) {
            GerarNfseRequest inValue = new GerarNfseRequest();
            inValue.GerarNfseEnvio = GerarNfseEnvio;
            return ((nfse)(this)).GerarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SubstituirNfseResponse nfse.SubstituirNfse(SubstituirNfseRequest request) {
            return base.Channel.SubstituirNfse(request);
        }
        
        public substituirNfseResposta SubstituirNfse(SubstituirNfseEnvio SubstituirNfseEnvio) {
            SubstituirNfseRequest inValue = new SubstituirNfseRequest();
            inValue.SubstituirNfseEnvio = SubstituirNfseEnvio;
            SubstituirNfseResponse retVal = ((nfse)(this)).SubstituirNfse(inValue);
            return retVal.SubstituirNfseResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<SubstituirNfseResponse> nfse.SubstituirNfseAsync(SubstituirNfseRequest request) {
            return base.Channel.SubstituirNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<SubstituirNfseResponse> SubstituirNfseAsync(SubstituirNfseEnvio SubstituirNfseEnvio) {
            SubstituirNfseRequest inValue = new SubstituirNfseRequest();
            inValue.SubstituirNfseEnvio = SubstituirNfseEnvio;
            return ((nfse)(this)).SubstituirNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RecepcionarLoteRpsSincronoResponse nfse.RecepcionarLoteRpsSincrono(RecepcionarLoteRpsSincronoRequest request) {
            return base.Channel.RecepcionarLoteRpsSincrono(request);
        }
        
        public enviarLoteRpsSincronoResposta RecepcionarLoteRpsSincrono(enviarLoteRpsSincronoEnvio RecepcionarLoteRpsSincronoEnvio) {
            RecepcionarLoteRpsSincronoRequest inValue = new RecepcionarLoteRpsSincronoRequest();
            inValue.RecepcionarLoteRpsSincronoEnvio = RecepcionarLoteRpsSincronoEnvio;
            RecepcionarLoteRpsSincronoResponse retVal = ((nfse)(this)).RecepcionarLoteRpsSincrono(inValue);
            return retVal.RecepcionarLoteRpsSincronoResposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RecepcionarLoteRpsSincronoResponse> nfse.RecepcionarLoteRpsSincronoAsync(RecepcionarLoteRpsSincronoRequest request) {
            return base.Channel.RecepcionarLoteRpsSincronoAsync(request);
        }
        
        public System.Threading.Tasks.Task<RecepcionarLoteRpsSincronoResponse> RecepcionarLoteRpsSincronoAsync(enviarLoteRpsSincronoEnvio RecepcionarLoteRpsSincronoEnvio) {
            RecepcionarLoteRpsSincronoRequest inValue = new RecepcionarLoteRpsSincronoRequest();
            inValue.RecepcionarLoteRpsSincronoEnvio = RecepcionarLoteRpsSincronoEnvio;
            return ((nfse)(this)).RecepcionarLoteRpsSincronoAsync(inValue);
        }
    }
}
