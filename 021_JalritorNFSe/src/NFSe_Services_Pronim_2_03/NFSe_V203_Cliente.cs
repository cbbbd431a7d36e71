namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_03 {
    using System.CodeDom.Compiler;
    using System.Diagnostics;
    using System.ServiceModel;
    using System.Threading.Tasks;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class NFSEConsultasClient : System.ServiceModel.ClientBase<INFSEConsultas>, INFSEConsultas {
        
        public NFSEConsultasClient() {
        }
        
        public NFSEConsultasClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public NFSEConsultasClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSEConsultasClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSEConsultasClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarSituacaoLoteRpsResponse INFSEConsultas.ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRps request) {
            return base.Channel.ConsultarSituacaoLoteRps(request);
        }
        
        public string ConsultarSituacaoLoteRps(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarSituacaoLoteRps inValue = new ConsultarSituacaoLoteRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            ConsultarSituacaoLoteRpsResponse retVal = ((INFSEConsultas)(this)).ConsultarSituacaoLoteRps(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarSituacaoLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarSituacaoLoteRpsResponse> INFSEConsultas.ConsultarSituacaoLoteRpsAsync(ConsultarSituacaoLoteRps request) {
            return base.Channel.ConsultarSituacaoLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarSituacaoLoteRpsResponse> ConsultarSituacaoLoteRpsAsync(Cabecalho cabecalho, string xmlEnvio) {
            ConsultarSituacaoLoteRps inValue = new ConsultarSituacaoLoteRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((INFSEConsultas)(this)).ConsultarSituacaoLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorRpsResponse INFSEConsultas.ConsultarNfsePorRps(ConsultarNfsePorRps request) {
            return base.Channel.ConsultarNfsePorRps(request);
        }
        
        public string ConsultarNfsePorRps(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfsePorRps inValue = new ConsultarNfsePorRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            ConsultarNfsePorRpsResponse retVal = ((INFSEConsultas)(this)).ConsultarNfsePorRps(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarNfsePorRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> INFSEConsultas.ConsultarNfsePorRpsAsync(ConsultarNfsePorRps request) {
            return base.Channel.ConsultarNfsePorRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfsePorRps inValue = new ConsultarNfsePorRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((INFSEConsultas)(this)).ConsultarNfsePorRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarLoteRpsResponse INFSEConsultas.ConsultarLoteRps(ConsultarLoteRps request) {
            return base.Channel.ConsultarLoteRps(request);
        }
        
        public string ConsultarLoteRps(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarLoteRps inValue = new ConsultarLoteRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            ConsultarLoteRpsResponse retVal = ((INFSEConsultas)(this)).ConsultarLoteRps(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarLoteRpsResponse> INFSEConsultas.ConsultarLoteRpsAsync(ConsultarLoteRps request) {
            return base.Channel.ConsultarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarLoteRpsResponse> ConsultarLoteRpsAsync(Cabecalho cabecalho, string xmlEnvio) {
            ConsultarLoteRps inValue = new ConsultarLoteRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((INFSEConsultas)(this)).ConsultarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseResponse INFSEConsultas.ConsultarNfse(ConsultarNfse request) {
            return base.Channel.ConsultarNfse(request);
        }
        
        public string ConsultarNfse(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfse inValue = new ConsultarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            ConsultarNfseResponse retVal = ((INFSEConsultas)(this)).ConsultarNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseResponse> INFSEConsultas.ConsultarNfseAsync(ConsultarNfse request) {
            return base.Channel.ConsultarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseResponse> ConsultarNfseAsync(Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfse inValue = new ConsultarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((INFSEConsultas)(this)).ConsultarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseServicoPrestadoResponse INFSEConsultas.ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestado request) {
            return base.Channel.ConsultarNfseServicoPrestado(request);
        }
        
        public string ConsultarNfseServicoPrestado(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfseServicoPrestado inValue = new ConsultarNfseServicoPrestado();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            ConsultarNfseServicoPrestadoResponse retVal = ((INFSEConsultas)(this)).ConsultarNfseServicoPrestado(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarNfseServicoPrestadoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseServicoPrestadoResponse> INFSEConsultas.ConsultarNfseServicoPrestadoAsync(ConsultarNfseServicoPrestado request) {
            return base.Channel.ConsultarNfseServicoPrestadoAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseServicoPrestadoResponse> ConsultarNfseServicoPrestadoAsync(Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfseServicoPrestado inValue = new ConsultarNfseServicoPrestado();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((INFSEConsultas)(this)).ConsultarNfseServicoPrestadoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseServicoTomadoResponse INFSEConsultas.ConsultarNfseServicoTomado(ConsultarNfseServicoTomado request) {
            return base.Channel.ConsultarNfseServicoTomado(request);
        }
        
        public string ConsultarNfseServicoTomado(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfseServicoTomado inValue = new ConsultarNfseServicoTomado();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            ConsultarNfseServicoTomadoResponse retVal = ((INFSEConsultas)(this)).ConsultarNfseServicoTomado(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarNfseServicoTomadoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseServicoTomadoResponse> INFSEConsultas.ConsultarNfseServicoTomadoAsync(ConsultarNfseServicoTomado request) {
            return base.Channel.ConsultarNfseServicoTomadoAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfseServicoTomadoResponse> ConsultarNfseServicoTomadoAsync(Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfseServicoTomado inValue = new ConsultarNfseServicoTomado();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((INFSEConsultas)(this)).ConsultarNfseServicoTomadoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorFaixaResponse INFSEConsultas.ConsultarNfsePorFaixa(ConsultarNfsePorFaixa request) {
            return base.Channel.ConsultarNfsePorFaixa(request);
        }
        
        public string ConsultarNfsePorFaixa(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfsePorFaixa inValue = new ConsultarNfsePorFaixa();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            ConsultarNfsePorFaixaResponse retVal = ((INFSEConsultas)(this)).ConsultarNfsePorFaixa(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfsePorFaixaResponse> INFSEConsultas.ConsultarNfsePorFaixaAsync(ConsultarNfsePorFaixa request) {
            return base.Channel.ConsultarNfsePorFaixaAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarNfsePorFaixaResponse> ConsultarNfsePorFaixaAsync(Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfsePorFaixa inValue = new ConsultarNfsePorFaixa();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((INFSEConsultas)(this)).ConsultarNfsePorFaixaAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarCartaCorrecaoResponse INFSEConsultas.ConsultarCartaCorrecao(ConsultarCartaCorrecao request) {
            return base.Channel.ConsultarCartaCorrecao(request);
        }
        
        public string ConsultarCartaCorrecao(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarCartaCorrecao inValue = new ConsultarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            ConsultarCartaCorrecaoResponse retVal = ((INFSEConsultas)(this)).ConsultarCartaCorrecao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarCartaCorrecaoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarCartaCorrecaoResponse> INFSEConsultas.ConsultarCartaCorrecaoAsync(ConsultarCartaCorrecao request) {
            return base.Channel.ConsultarCartaCorrecaoAsync(request);
        }
        
        public System.Threading.Tasks.Task<ConsultarCartaCorrecaoResponse> ConsultarCartaCorrecaoAsync(Cabecalho cabecalho, string xmlEnvio) {
            ConsultarCartaCorrecao inValue = new ConsultarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((INFSEConsultas)(this)).ConsultarCartaCorrecaoAsync(inValue);
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RecepcionarLoteRps", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class RecepcionarLoteRps {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;

        public RecepcionarLoteRps() {
        }

        public RecepcionarLoteRps(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RecepcionarLoteRpsResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class RecepcionarLoteRpsResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string RecepcionarLoteRpsResult;

        public RecepcionarLoteRpsResponse() {
        }

        public RecepcionarLoteRpsResponse(Cabecalho cabecalho, string RecepcionarLoteRpsResult) {
            this.cabecalho = cabecalho;
            this.RecepcionarLoteRpsResult = RecepcionarLoteRpsResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EnviarLoteRpsSincrono", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class EnviarLoteRpsSincrono {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;

        public EnviarLoteRpsSincrono() {
        }

        public EnviarLoteRpsSincrono(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EnviarLoteRpsSincronoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class EnviarLoteRpsSincronoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string EnviarLoteRpsSincronoResult;

        public EnviarLoteRpsSincronoResponse() {
        }

        public EnviarLoteRpsSincronoResponse(Cabecalho cabecalho, string EnviarLoteRpsSincronoResult) {
            this.cabecalho = cabecalho;
            this.EnviarLoteRpsSincronoResult = EnviarLoteRpsSincronoResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarNfse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarNfse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;

        public GerarNfse() {
        }

        public GerarNfse(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarNfseResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarNfseResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string GerarNfseResponseResult;

        public GerarNfseResponse() {
        }

        public GerarNfseResponse(Cabecalho cabecalho, string GerarNfseResponseResult) {
            this.cabecalho = cabecalho;
            this.GerarNfseResponseResult = GerarNfseResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelarNfse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CancelarNfse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;

        public CancelarNfse() {
        }

        public CancelarNfse(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelarNfseResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CancelarNfseResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string CancelarNfseResult;

        public CancelarNfseResponse() {
        }

        public CancelarNfseResponse(Cabecalho cabecalho, string CancelarNfseResult) {
            this.cabecalho = cabecalho;
            this.CancelarNfseResult = CancelarNfseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="SubstituirNfse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class SubstituirNfse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;

        public SubstituirNfse() {
        }

        public SubstituirNfse(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="SubstituirNfseResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class SubstituirNfseResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string SubstituirNfseResult;

        public SubstituirNfseResponse() {
        }

        public SubstituirNfseResponse(Cabecalho cabecalho, string SubstituirNfseResult) {
            this.cabecalho = cabecalho;
            this.SubstituirNfseResult = SubstituirNfseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarCartaCorrecao", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarCartaCorrecao {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;

        public GerarCartaCorrecao() {
        }

        public GerarCartaCorrecao(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarCartaCorrecaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarCartaCorrecaoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string GerarCartaCorrecaoResponseResult;

        public GerarCartaCorrecaoResponse() {
        }

        public GerarCartaCorrecaoResponse(Cabecalho cabecalho, string GerarCartaCorrecaoResponseResult) {
            this.cabecalho = cabecalho;
            this.GerarCartaCorrecaoResponseResult = GerarCartaCorrecaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelarCartaCorrecao", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CancelarCartaCorrecao {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;

        public CancelarCartaCorrecao() {
        }

        public CancelarCartaCorrecao(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelarCartaCorrecaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CancelarCartaCorrecaoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string CancelarCartaCorrecaoResponseResult;

        public CancelarCartaCorrecaoResponse() {
        }

        public CancelarCartaCorrecaoResponse(Cabecalho cabecalho, string CancelarCartaCorrecaoResponseResult) {
            this.cabecalho = cabecalho;
            this.CancelarCartaCorrecaoResponseResult = CancelarCartaCorrecaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarManifestacao", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarManifestacao {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;

        public GerarManifestacao() {
        }

        public GerarManifestacao(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarManifestacaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarManifestacaoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string GerarManifestacaoResponseResult;

        public GerarManifestacaoResponse() {
        }

        public GerarManifestacaoResponse(Cabecalho cabecalho, string GerarManifestacaoResponseResult) {
            this.cabecalho = cabecalho;
            this.GerarManifestacaoResponseResult = GerarManifestacaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EnviarLoteDeclaracao", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class EnviarLoteDeclaracao {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;

        public EnviarLoteDeclaracao() {
        }

        public EnviarLoteDeclaracao(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
}
