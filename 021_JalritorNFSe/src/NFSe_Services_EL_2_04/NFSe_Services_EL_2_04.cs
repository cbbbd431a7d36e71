#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_EL_2_04 {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class RecepcionarLoteRpsSincronoRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.abrasf.org.br", Order=0)]
        public RecepcionarLoteRpsSincrono RecepcionarLoteRpsSincrono;
        
        public RecepcionarLoteRpsSincronoRequest() {
        }
        
        public RecepcionarLoteRpsSincronoRequest(RecepcionarLoteRpsSincrono RecepcionarLoteRpsSincrono) {
            this.RecepcionarLoteRpsSincrono = RecepcionarLoteRpsSincrono;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class RecepcionarLoteRpsSincronoResponse1 {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.abrasf.org.br", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public object RecepcionarLoteRpsSincronoResponse;
        
        public RecepcionarLoteRpsSincronoResponse1() {
        }
        
        public RecepcionarLoteRpsSincronoResponse1(object RecepcionarLoteRpsSincronoResponse) {
            this.RecepcionarLoteRpsSincronoResponse = RecepcionarLoteRpsSincronoResponse;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class nfseClient : System.ServiceModel.ClientBase<nfse>, nfse {
        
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
        
        public object CancelarNfse(CancelarNfse CancelarNfse1) {
            CancelarNfseRequest inValue = new CancelarNfseRequest();
            inValue.CancelarNfse = CancelarNfse1;
            CancelarNfseResponse1 retVal = ((nfse)(this)).CancelarNfse(inValue);
            return retVal.CancelarNfseResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CancelarNfseResponse1> nfse.CancelarNfseAsync(CancelarNfseRequest request) {
            return base.Channel.CancelarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<CancelarNfseResponse1> CancelarNfseAsync(CancelarNfse CancelarNfse) {
            CancelarNfseRequest inValue = new CancelarNfseRequest();
            inValue.CancelarNfse = CancelarNfse;
            return ((nfse)(this)).CancelarNfseAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarLoteRpsResponse1 nfse.ConsultarLoteRps(ConsultarLoteRpsRequest request) {
            return base.Channel.ConsultarLoteRps(request);
        }
        
        public object ConsultarLoteRps(ConsultarLoteRps ConsultarLoteRps1) {
            ConsultarLoteRpsRequest inValue = new ConsultarLoteRpsRequest();
            inValue.ConsultarLoteRps = ConsultarLoteRps1;
            ConsultarLoteRpsResponse1 retVal = ((nfse)(this)).ConsultarLoteRps(inValue);
            return retVal.ConsultarLoteRpsResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarLoteRpsResponse1> nfse.ConsultarLoteRpsAsync(ConsultarLoteRpsRequest request) {
            return base.Channel.ConsultarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarLoteRpsResponse1> ConsultarLoteRpsAsync(ConsultarLoteRps ConsultarLoteRps) {
            ConsultarLoteRpsRequest inValue = new ConsultarLoteRpsRequest();
            inValue.ConsultarLoteRps = ConsultarLoteRps;
            return ((nfse)(this)).ConsultarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorFaixaResponse1 nfse.ConsultarNfsePorFaixa(ConsultarNfsePorFaixaRequest request) {
            return base.Channel.ConsultarNfsePorFaixa(request);
        }
        
        public object ConsultarNfsePorFaixa(ConsultarNfsePorFaixa ConsultarNfsePorFaixa1) {
            ConsultarNfsePorFaixaRequest inValue = new ConsultarNfsePorFaixaRequest();
            inValue.ConsultarNfsePorFaixa = ConsultarNfsePorFaixa1;
            ConsultarNfsePorFaixaResponse1 retVal = ((nfse)(this)).ConsultarNfsePorFaixa(inValue);
            return retVal.ConsultarNfsePorFaixaResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfsePorFaixaResponse1> nfse.ConsultarNfsePorFaixaAsync(ConsultarNfsePorFaixaRequest request) {
            return base.Channel.ConsultarNfsePorFaixaAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfsePorFaixaResponse1> ConsultarNfsePorFaixaAsync(ConsultarNfsePorFaixa ConsultarNfsePorFaixa) {
            ConsultarNfsePorFaixaRequest inValue = new ConsultarNfsePorFaixaRequest();
            inValue.ConsultarNfsePorFaixa = ConsultarNfsePorFaixa;
            return ((nfse)(this)).ConsultarNfsePorFaixaAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorRpsResponse1 nfse.ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request) {
            return base.Channel.ConsultarNfsePorRps(request);
        }
        
        public object ConsultarNfsePorRps(ConsultarNfsePorRps ConsultarNfsePorRps1) {
            ConsultarNfsePorRpsRequest inValue = new ConsultarNfsePorRpsRequest();
            inValue.ConsultarNfsePorRps = ConsultarNfsePorRps1;
            ConsultarNfsePorRpsResponse1 retVal = ((nfse)(this)).ConsultarNfsePorRps(inValue);
            return retVal.ConsultarNfsePorRpsResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse1> nfse.ConsultarNfsePorRpsAsync(ConsultarNfsePorRpsRequest request) {
            return base.Channel.ConsultarNfsePorRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse1> ConsultarNfsePorRpsAsync(ConsultarNfsePorRps ConsultarNfsePorRps) {
            ConsultarNfsePorRpsRequest inValue = new ConsultarNfsePorRpsRequest();
            inValue.ConsultarNfsePorRps = ConsultarNfsePorRps;
            return ((nfse)(this)).ConsultarNfsePorRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RecepcionarLoteRpsResponse1 nfse.RecepcionarLoteRps(RecepcionarLoteRpsRequest request) {
            return base.Channel.RecepcionarLoteRps(request);
        }
        
        public object RecepcionarLoteRps(RecepcionarLoteRps RecepcionarLoteRps1) {
            RecepcionarLoteRpsRequest inValue = new RecepcionarLoteRpsRequest();
            inValue.RecepcionarLoteRps = RecepcionarLoteRps1;
            RecepcionarLoteRpsResponse1 retVal = ((nfse)(this)).RecepcionarLoteRps(inValue);
            return retVal.RecepcionarLoteRpsResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RecepcionarLoteRpsResponse1> nfse.RecepcionarLoteRpsAsync(RecepcionarLoteRpsRequest request) {
            return base.Channel.RecepcionarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<RecepcionarLoteRpsResponse1> RecepcionarLoteRpsAsync(RecepcionarLoteRps RecepcionarLoteRps) {
            RecepcionarLoteRpsRequest inValue = new RecepcionarLoteRpsRequest();
            inValue.RecepcionarLoteRps = RecepcionarLoteRps;
            return ((nfse)(this)).RecepcionarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GerarNfseResponse1 nfse.GerarNfse(GerarNfseRequest request) {
            return base.Channel.GerarNfse(request);
        }
        
        public object GerarNfse(GerarNfse GerarNfse1) {
            GerarNfseRequest inValue = new GerarNfseRequest();
            inValue.GerarNfse = GerarNfse1;
            GerarNfseResponse1 retVal = ((nfse)(this)).GerarNfse(inValue);
            return retVal.GerarNfseResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GerarNfseResponse1> nfse.GerarNfseAsync(GerarNfseRequest request) {
            return base.Channel.GerarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<GerarNfseResponse1> GerarNfseAsync(GerarNfse GerarNfse) {
            GerarNfseRequest inValue = new GerarNfseRequest();
            inValue.GerarNfse = GerarNfse;
            return ((nfse)(this)).GerarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SubstituirNfseResponse1 nfse.SubstituirNfse(SubstituirNfseRequest request) {
            return base.Channel.SubstituirNfse(request);
        }
        
        public object SubstituirNfse(SubstituirNfse SubstituirNfse1) {
            SubstituirNfseRequest inValue = new SubstituirNfseRequest();
            inValue.SubstituirNfse = SubstituirNfse1;
            SubstituirNfseResponse1 retVal = ((nfse)(this)).SubstituirNfse(inValue);
            return retVal.SubstituirNfseResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<SubstituirNfseResponse1> nfse.SubstituirNfseAsync(SubstituirNfseRequest request) {
            return base.Channel.SubstituirNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<SubstituirNfseResponse1> SubstituirNfseAsync(SubstituirNfse SubstituirNfse) {
            SubstituirNfseRequest inValue = new SubstituirNfseRequest();
            inValue.SubstituirNfse = SubstituirNfse;
            return ((nfse)(this)).SubstituirNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseServicoPrestadoResponse1 nfse.ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestadoRequest request) {
            return base.Channel.ConsultarNfseServicoPrestado(request);
        }
        
        public object ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestado ConsultarNfseServicoPrestado1) {
            ConsultarNfseServicoPrestadoRequest inValue = new ConsultarNfseServicoPrestadoRequest();
            inValue.ConsultarNfseServicoPrestado = ConsultarNfseServicoPrestado1;
            ConsultarNfseServicoPrestadoResponse1 retVal = ((nfse)(this)).ConsultarNfseServicoPrestado(inValue);
            return retVal.ConsultarNfseServicoPrestadoResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseServicoPrestadoResponse1> nfse.ConsultarNfseServicoPrestadoAsync(ConsultarNfseServicoPrestadoRequest request) {
            return base.Channel.ConsultarNfseServicoPrestadoAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseServicoPrestadoResponse1> ConsultarNfseServicoPrestadoAsync(ConsultarNfseServicoPrestado ConsultarNfseServicoPrestado) {
            ConsultarNfseServicoPrestadoRequest inValue = new ConsultarNfseServicoPrestadoRequest();
            inValue.ConsultarNfseServicoPrestado = ConsultarNfseServicoPrestado;
            return ((nfse)(this)).ConsultarNfseServicoPrestadoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseServicoTomadoResponse1 nfse.ConsultarNfseServicoTomado(ConsultarNfseServicoTomadoRequest request) {
            return base.Channel.ConsultarNfseServicoTomado(request);
        }
        
        public object ConsultarNfseServicoTomado(ConsultarNfseServicoTomado ConsultarNfseServicoTomado1) {
            ConsultarNfseServicoTomadoRequest inValue = new ConsultarNfseServicoTomadoRequest();
            inValue.ConsultarNfseServicoTomado = ConsultarNfseServicoTomado1;
            ConsultarNfseServicoTomadoResponse1 retVal = ((nfse)(this)).ConsultarNfseServicoTomado(inValue);
            return retVal.ConsultarNfseServicoTomadoResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseServicoTomadoResponse1> nfse.ConsultarNfseServicoTomadoAsync(ConsultarNfseServicoTomadoRequest request) {
            return base.Channel.ConsultarNfseServicoTomadoAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseServicoTomadoResponse1> ConsultarNfseServicoTomadoAsync(ConsultarNfseServicoTomado ConsultarNfseServicoTomado) {
            ConsultarNfseServicoTomadoRequest inValue = new ConsultarNfseServicoTomadoRequest();
            inValue.ConsultarNfseServicoTomado = ConsultarNfseServicoTomado;
            return ((nfse)(this)).ConsultarNfseServicoTomadoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RecepcionarLoteRpsSincronoResponse1 nfse.RecepcionarLoteRpsSincrono(RecepcionarLoteRpsSincronoRequest request) {
            return base.Channel.RecepcionarLoteRpsSincrono(request);
        }
        
        public object RecepcionarLoteRpsSincrono(RecepcionarLoteRpsSincrono RecepcionarLoteRpsSincrono1) {
            RecepcionarLoteRpsSincronoRequest inValue = new RecepcionarLoteRpsSincronoRequest();
            inValue.RecepcionarLoteRpsSincrono = RecepcionarLoteRpsSincrono1;
            RecepcionarLoteRpsSincronoResponse1 retVal = ((nfse)(this)).RecepcionarLoteRpsSincrono(inValue);
            return retVal.RecepcionarLoteRpsSincronoResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RecepcionarLoteRpsSincronoResponse1> nfse.RecepcionarLoteRpsSincronoAsync(RecepcionarLoteRpsSincronoRequest request) {
            return base.Channel.RecepcionarLoteRpsSincronoAsync(request);
        }
        
        public System.Threading.Tasks.Task<RecepcionarLoteRpsSincronoResponse1> RecepcionarLoteRpsSincronoAsync(RecepcionarLoteRpsSincrono RecepcionarLoteRpsSincrono) {
            RecepcionarLoteRpsSincronoRequest inValue = new RecepcionarLoteRpsSincronoRequest();
            inValue.RecepcionarLoteRpsSincrono = RecepcionarLoteRpsSincrono;
            return ((nfse)(this)).RecepcionarLoteRpsSincronoAsync(inValue);
        }
    }
}
#pragma warning restore 1591
