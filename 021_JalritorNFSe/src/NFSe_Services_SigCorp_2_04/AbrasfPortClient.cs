namespace Jalritor.NFS_e.NFSe_Services_SigCorp_2_04 {
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThrough()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class ConsultarNfseServicoPrestadoRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="ConsultarNfseServicoPrestado", Namespace="https://testechapecoabrasf.meumunicipio.online/ws", Order=0)]
        public ConsultarNfseServicoPrestadoRequestBody Body;
        
        public ConsultarNfseServicoPrestadoRequest() {
        }
        
        public ConsultarNfseServicoPrestadoRequest(ConsultarNfseServicoPrestadoRequestBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThrough()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class ConsultarNfseServicoPrestadoResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="ConsultarNfseServicoPrestadoResponse", Namespace="https://testechapecoabrasf.meumunicipio.online/ws", Order=0)]
        public ConsultarNfseServicoPrestadoResponseBody Body;
        
        public ConsultarNfseServicoPrestadoResponse() {
        }
        
        public ConsultarNfseServicoPrestadoResponse(ConsultarNfseServicoPrestadoResponseBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThrough()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class ConsultarNfseServicoTomadoRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="ConsultarNfseServicoTomado", Namespace="https://testechapecoabrasf.meumunicipio.online/ws", Order=0)]
        public ConsultarNfseServicoTomadoRequestBody Body;
        
        public ConsultarNfseServicoTomadoRequest() {
        }
        
        public ConsultarNfseServicoTomadoRequest(ConsultarNfseServicoTomadoRequestBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThrough()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class ConsultarNfseServicoTomadoResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="ConsultarNfseServicoTomadoResponse", Namespace="https://testechapecoabrasf.meumunicipio.online/ws", Order=0)]
        public ConsultarNfseServicoTomadoResponseBody Body;
        
        public ConsultarNfseServicoTomadoResponse() {
        }
        
        public ConsultarNfseServicoTomadoResponse(ConsultarNfseServicoTomadoResponseBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThrough()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class ConsultarNfseFaixaRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="ConsultarNfseFaixa", Namespace="https://testechapecoabrasf.meumunicipio.online/ws", Order=0)]
        public ConsultarNfseFaixaRequestBody Body;
        
        public ConsultarNfseFaixaRequest() {
        }
        
        public ConsultarNfseFaixaRequest(ConsultarNfseFaixaRequestBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThrough()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class ConsultarNfseFaixaResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="ConsultarNfseFaixaResponse", Namespace="https://testechapecoabrasf.meumunicipio.online/ws", Order=0)]
        public ConsultarNfseFaixaResponseBody Body;
        
        public ConsultarNfseFaixaResponse() {
        }
        
        public ConsultarNfseFaixaResponse(ConsultarNfseFaixaResponseBody Body) {
            this.Body = Body;
        }
    }
    
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class AbrasfPortClient : System.ServiceModel.ClientBase<AbrasfPort>, AbrasfPort {
        
        public AbrasfPortClient() {
        }
        
        public AbrasfPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public AbrasfPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public AbrasfPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public AbrasfPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RecepcionarLoteRpsResponse AbrasfPort.RecepcionarLoteRps(RecepcionarLoteRpsRequest request) {
            return base.Channel.RecepcionarLoteRps(request);
        }
        
        public string RecepcionarLoteRps(string xml) {
            RecepcionarLoteRpsRequest inValue = new RecepcionarLoteRpsRequest();
            inValue.Body = new RecepcionarLoteRpsRequestBody();
            inValue.Body.xml = xml;
            RecepcionarLoteRpsResponse retVal = ((AbrasfPort)(this)).RecepcionarLoteRps(inValue);
            return retVal.Body.RecepcionarLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RecepcionarLoteRpsResponse> AbrasfPort.RecepcionarLoteRpsAsync(RecepcionarLoteRpsRequest request) {
            return base.Channel.RecepcionarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<RecepcionarLoteRpsResponse> RecepcionarLoteRpsAsync(string xml) {
            RecepcionarLoteRpsRequest inValue = new RecepcionarLoteRpsRequest();
            inValue.Body = new RecepcionarLoteRpsRequestBody();
            inValue.Body.xml = xml;
            return ((AbrasfPort)(this)).RecepcionarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RecepcionarLoteRpsSincronoResponse AbrasfPort.RecepcionarLoteRpsSincrono(RecepcionarLoteRpsSincronoRequest request) {
            return base.Channel.RecepcionarLoteRpsSincrono(request);
        }
        
        public string RecepcionarLoteRpsSincrono(string xml) {
            RecepcionarLoteRpsSincronoRequest inValue = new RecepcionarLoteRpsSincronoRequest();
            inValue.Body = new RecepcionarLoteRpsSincronoRequestBody();
            inValue.Body.xml = xml;
            RecepcionarLoteRpsSincronoResponse retVal = ((AbrasfPort)(this)).RecepcionarLoteRpsSincrono(inValue);
            return retVal.Body.RecepcionarLoteRpsSincronoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RecepcionarLoteRpsSincronoResponse> AbrasfPort.RecepcionarLoteRpsSincronoAsync(RecepcionarLoteRpsSincronoRequest request) {
            return base.Channel.RecepcionarLoteRpsSincronoAsync(request);
        }
        
        public System.Threading.Tasks.Task<RecepcionarLoteRpsSincronoResponse> RecepcionarLoteRpsSincronoAsync(string xml) {
            RecepcionarLoteRpsSincronoRequest inValue = new RecepcionarLoteRpsSincronoRequest();
            inValue.Body = new RecepcionarLoteRpsSincronoRequestBody();
            inValue.Body.xml = xml;
            return ((AbrasfPort)(this)).RecepcionarLoteRpsSincronoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GerarNfseResponse AbrasfPort.GerarNfse(GerarNfseRequest request) {
            return base.Channel.GerarNfse(request);
        }
        
        public string GerarNfse(string xml) {
            GerarNfseRequest inValue = new GerarNfseRequest();
            inValue.Body = new GerarNfseRequestBody();
            inValue.Body.xml = xml;
            GerarNfseResponse retVal = ((AbrasfPort)(this)).GerarNfse(inValue);
            return retVal.Body.GerarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GerarNfseResponse> AbrasfPort.GerarNfseAsync(GerarNfseRequest request) {
            return base.Channel.GerarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<GerarNfseResponse> GerarNfseAsync(string xml) {
            GerarNfseRequest inValue = new GerarNfseRequest();
            inValue.Body = new GerarNfseRequestBody();
            inValue.Body.xml = xml;
            return ((AbrasfPort)(this)).GerarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CancelarNfseResponse AbrasfPort.CancelarNfse(CancelarNfseRequest request) {
            return base.Channel.CancelarNfse(request);
        }
        
        public string CancelarNfse(string xml) {
            CancelarNfseRequest inValue = new CancelarNfseRequest();
            inValue.Body = new CancelarNfseRequestBody();
            inValue.Body.xml = xml;
            CancelarNfseResponse retVal = ((AbrasfPort)(this)).CancelarNfse(inValue);
            return retVal.Body.CancelarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CancelarNfseResponse> AbrasfPort.CancelarNfseAsync(CancelarNfseRequest request) {
            return base.Channel.CancelarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<CancelarNfseResponse> CancelarNfseAsync(string xml) {
            CancelarNfseRequest inValue = new CancelarNfseRequest();
            inValue.Body = new CancelarNfseRequestBody();
            inValue.Body.xml = xml;
            return ((AbrasfPort)(this)).CancelarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SubstituirNfseResponse AbrasfPort.SubstituirNfse(SubstituirNfseRequest request) {
            return base.Channel.SubstituirNfse(request);
        }
        
        public string SubstituirNfse(string xml) {
            SubstituirNfseRequest inValue = new SubstituirNfseRequest();
            inValue.Body = new SubstituirNfseRequestBody();
            inValue.Body.xml = xml;
            SubstituirNfseResponse retVal = ((AbrasfPort)(this)).SubstituirNfse(inValue);
            return retVal.Body.SubstituirNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<SubstituirNfseResponse> AbrasfPort.SubstituirNfseAsync(SubstituirNfseRequest request) {
            return base.Channel.SubstituirNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<SubstituirNfseResponse> SubstituirNfseAsync(string xml) {
            SubstituirNfseRequest inValue = new SubstituirNfseRequest();
            inValue.Body = new SubstituirNfseRequestBody();
            inValue.Body.xml = xml;
            return ((AbrasfPort)(this)).SubstituirNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarLoteRpsResponse AbrasfPort.ConsultarLoteRps(ConsultarLoteRpsRequest request) {
            return base.Channel.ConsultarLoteRps(request);
        }
        
        public string ConsultarLoteRps(string xml) {
            ConsultarLoteRpsRequest inValue = new ConsultarLoteRpsRequest();
            inValue.Body = new ConsultarLoteRpsRequestBody();
            inValue.Body.xml = xml;
            ConsultarLoteRpsResponse retVal = ((AbrasfPort)(this)).ConsultarLoteRps(inValue);
            return retVal.Body.ConsultarLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarLoteRpsResponse> AbrasfPort.ConsultarLoteRpsAsync(ConsultarLoteRpsRequest request) {
            return base.Channel.ConsultarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarLoteRpsResponse> ConsultarLoteRpsAsync(string xml) {
            ConsultarLoteRpsRequest inValue = new ConsultarLoteRpsRequest();
            inValue.Body = new ConsultarLoteRpsRequestBody();
            inValue.Body.xml = xml;
            return ((AbrasfPort)(this)).ConsultarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorRpsResponse AbrasfPort.ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request) {
            return base.Channel.ConsultarNfsePorRps(request);
        }
        
        public string ConsultarNfsePorRps(string xml) {
            ConsultarNfsePorRpsRequest inValue = new ConsultarNfsePorRpsRequest();
            inValue.Body = new ConsultarNfsePorRpsRequestBody();
            inValue.Body.xml = xml;
            ConsultarNfsePorRpsResponse retVal = ((AbrasfPort)(this)).ConsultarNfsePorRps(inValue);
            return retVal.Body.ConsultarNfsePorRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> AbrasfPort.ConsultarNfsePorRpsAsync(ConsultarNfsePorRpsRequest request) {
            return base.Channel.ConsultarNfsePorRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(string xml) {
            ConsultarNfsePorRpsRequest inValue = new ConsultarNfsePorRpsRequest();
            inValue.Body = new ConsultarNfsePorRpsRequestBody();
            inValue.Body.xml = xml;
            return ((AbrasfPort)(this)).ConsultarNfsePorRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseServicoPrestadoResponse AbrasfPort.ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestadoRequest request) {
            return base.Channel.ConsultarNfseServicoPrestado(request);
        }
        
        public string ConsultarNfseServicoPrestado(string xml) {
            ConsultarNfseServicoPrestadoRequest inValue = new ConsultarNfseServicoPrestadoRequest();
            inValue.Body = new ConsultarNfseServicoPrestadoRequestBody();
            inValue.Body.xml = xml;
            ConsultarNfseServicoPrestadoResponse retVal = ((AbrasfPort)(this)).ConsultarNfseServicoPrestado(inValue);
            return retVal.Body.ConsultarNfseServicoPrestadoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseServicoPrestadoResponse> AbrasfPort.ConsultarNfseServicoPrestadoAsync(ConsultarNfseServicoPrestadoRequest request) {
            return base.Channel.ConsultarNfseServicoPrestadoAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseServicoPrestadoResponse> ConsultarNfseServicoPrestadoAsync(string xml) {
            ConsultarNfseServicoPrestadoRequest inValue = new ConsultarNfseServicoPrestadoRequest();
            inValue.Body = new ConsultarNfseServicoPrestadoRequestBody();
            inValue.Body.xml = xml;
            return ((AbrasfPort)(this)).ConsultarNfseServicoPrestadoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseServicoTomadoResponse AbrasfPort.ConsultarNfseServicoTomado(ConsultarNfseServicoTomadoRequest request) {
            return base.Channel.ConsultarNfseServicoTomado(request);
        }
        
        public string ConsultarNfseServicoTomado(string xml) {
            ConsultarNfseServicoTomadoRequest inValue = new ConsultarNfseServicoTomadoRequest();
            inValue.Body = new ConsultarNfseServicoTomadoRequestBody();
            inValue.Body.xml = xml;
            ConsultarNfseServicoTomadoResponse retVal = ((AbrasfPort)(this)).ConsultarNfseServicoTomado(inValue);
            return retVal.Body.ConsultarNfseServicoTomadoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseServicoTomadoResponse> AbrasfPort.ConsultarNfseServicoTomadoAsync(ConsultarNfseServicoTomadoRequest request) {
            return base.Channel.ConsultarNfseServicoTomadoAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseServicoTomadoResponse> ConsultarNfseServicoTomadoAsync(string xml) {
            ConsultarNfseServicoTomadoRequest inValue = new ConsultarNfseServicoTomadoRequest();
            inValue.Body = new ConsultarNfseServicoTomadoRequestBody();
            inValue.Body.xml = xml;
            return ((AbrasfPort)(this)).ConsultarNfseServicoTomadoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseFaixaResponse AbrasfPort.ConsultarNfseFaixa(ConsultarNfseFaixaRequest request) {
            return base.Channel.ConsultarNfseFaixa(request);
        }
        
        public string ConsultarNfseFaixa(string xml) {
            ConsultarNfseFaixaRequest inValue = new ConsultarNfseFaixaRequest();
            inValue.Body = new ConsultarNfseFaixaRequestBody();
            inValue.Body.xml = xml;
            ConsultarNfseFaixaResponse retVal = ((AbrasfPort)(this)).ConsultarNfseFaixa(inValue);
            return retVal.Body.ConsultarNfseFaixaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseFaixaResponse> AbrasfPort.ConsultarNfseFaixaAsync(ConsultarNfseFaixaRequest request) {
            return base.Channel.ConsultarNfseFaixaAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseFaixaResponse> ConsultarNfseFaixaAsync(string xml) {
            ConsultarNfseFaixaRequest inValue = new ConsultarNfseFaixaRequest();
            inValue.Body = new ConsultarNfseFaixaRequestBody();
            inValue.Body.xml = xml;
            return ((AbrasfPort)(this)).ConsultarNfseFaixaAsync(inValue);
        }
    }
}
