namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_02 {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarSituacaoLoteRps", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarSituacaoLoteRps {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public ConsultarSituacaoLoteRps() {
        }
        
        public ConsultarSituacaoLoteRps(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarSituacaoLoteRpsResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarSituacaoLoteRpsResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ConsultarSituacaoLoteRpsResult;
        
        public ConsultarSituacaoLoteRpsResponse() {
        }
        
        public ConsultarSituacaoLoteRpsResponse(Cabecalho cabecalho, string ConsultarSituacaoLoteRpsResult) {
            this.cabecalho = cabecalho;
            this.ConsultarSituacaoLoteRpsResult = ConsultarSituacaoLoteRpsResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorRps", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarNfsePorRps {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public ConsultarNfsePorRps() {
        }
        
        public ConsultarNfsePorRps(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorRpsResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarNfsePorRpsResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ConsultarNfsePorRpsResult;
        
        public ConsultarNfsePorRpsResponse() {
        }
        
        public ConsultarNfsePorRpsResponse(Cabecalho cabecalho, string ConsultarNfsePorRpsResult) {
            this.cabecalho = cabecalho;
            this.ConsultarNfsePorRpsResult = ConsultarNfsePorRpsResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarLoteRps", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarLoteRps {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public ConsultarLoteRps() {
        }
        
        public ConsultarLoteRps(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarLoteRpsResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarLoteRpsResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ConsultarLoteRpsResult;
        
        public ConsultarLoteRpsResponse() {
        }
        
        public ConsultarLoteRpsResponse(Cabecalho cabecalho, string ConsultarLoteRpsResult) {
            this.cabecalho = cabecalho;
            this.ConsultarLoteRpsResult = ConsultarLoteRpsResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarNfse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public ConsultarNfse() {
        }
        
        public ConsultarNfse(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfseResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarNfseResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ConsultarNfseResult;
        
        public ConsultarNfseResponse() {
        }
        
        public ConsultarNfseResponse(Cabecalho cabecalho, string ConsultarNfseResult) {
            this.cabecalho = cabecalho;
            this.ConsultarNfseResult = ConsultarNfseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfseServicoPrestado", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarNfseServicoPrestado {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public ConsultarNfseServicoPrestado() {
        }
        
        public ConsultarNfseServicoPrestado(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfseServicoPrestadoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarNfseServicoPrestadoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ConsultarNfseServicoPrestadoResult;
        
        public ConsultarNfseServicoPrestadoResponse() {
        }
        
        public ConsultarNfseServicoPrestadoResponse(Cabecalho cabecalho, string ConsultarNfseServicoPrestadoResult) {
            this.cabecalho = cabecalho;
            this.ConsultarNfseServicoPrestadoResult = ConsultarNfseServicoPrestadoResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfseServicoTomado", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarNfseServicoTomado {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public ConsultarNfseServicoTomado() {
        }
        
        public ConsultarNfseServicoTomado(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfseServicoTomadoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarNfseServicoTomadoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ConsultarNfseServicoTomadoResult;
        
        public ConsultarNfseServicoTomadoResponse() {
        }
        
        public ConsultarNfseServicoTomadoResponse(Cabecalho cabecalho, string ConsultarNfseServicoTomadoResult) {
            this.cabecalho = cabecalho;
            this.ConsultarNfseServicoTomadoResult = ConsultarNfseServicoTomadoResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorFaixa", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarNfsePorFaixa {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public ConsultarNfsePorFaixa() {
        }
        
        public ConsultarNfsePorFaixa(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorFaixaResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarNfsePorFaixaResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ConsultarNfseResult;
        
        public ConsultarNfsePorFaixaResponse() {
        }
        
        public ConsultarNfsePorFaixaResponse(Cabecalho cabecalho, string ConsultarNfseResult) {
            this.cabecalho = cabecalho;
            this.ConsultarNfseResult = ConsultarNfseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarCartaCorrecao", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarCartaCorrecao {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public ConsultarCartaCorrecao() {
        }
        
        public ConsultarCartaCorrecao(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarCartaCorrecaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarCartaCorrecaoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ConsultarCartaCorrecaoResult;
        
        public ConsultarCartaCorrecaoResponse() {
        }
        
        public ConsultarCartaCorrecaoResponse(Cabecalho cabecalho, string ConsultarCartaCorrecaoResult) {
            this.cabecalho = cabecalho;
            this.ConsultarCartaCorrecaoResult = ConsultarCartaCorrecaoResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class NFSEConsultasClient : System.ServiceModel.ClientBase<INFSEConsultas>, INFSEConsultas {
        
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
            ConsultarSituacaoLoteRps request = new ConsultarSituacaoLoteRps();
            request.cabecalho = cabecalho;
            request.xmlEnvio = xmlEnvio;
            ConsultarSituacaoLoteRpsResponse response = ((INFSEConsultas)(this)).ConsultarSituacaoLoteRps(request);
            cabecalho = response.cabecalho;
            return response.ConsultarSituacaoLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorRpsResponse INFSEConsultas.ConsultarNfsePorRps(ConsultarNfsePorRps request) {
            return base.Channel.ConsultarNfsePorRps(request);
        }
        
        public string ConsultarNfsePorRps(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfsePorRps request = new ConsultarNfsePorRps();
            request.cabecalho = cabecalho;
            request.xmlEnvio = xmlEnvio;
            ConsultarNfsePorRpsResponse response = ((INFSEConsultas)(this)).ConsultarNfsePorRps(request);
            cabecalho = response.cabecalho;
            return response.ConsultarNfsePorRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarLoteRpsResponse INFSEConsultas.ConsultarLoteRps(ConsultarLoteRps request) {
            return base.Channel.ConsultarLoteRps(request);
        }
        
        public string ConsultarLoteRps(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarLoteRps request = new ConsultarLoteRps();
            request.cabecalho = cabecalho;
            request.xmlEnvio = xmlEnvio;
            ConsultarLoteRpsResponse response = ((INFSEConsultas)(this)).ConsultarLoteRps(request);
            cabecalho = response.cabecalho;
            return response.ConsultarLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseResponse INFSEConsultas.ConsultarNfse(ConsultarNfse request) {
            return base.Channel.ConsultarNfse(request);
        }
        
        public string ConsultarNfse(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfse request = new ConsultarNfse();
            request.cabecalho = cabecalho;
            request.xmlEnvio = xmlEnvio;
            ConsultarNfseResponse response = ((INFSEConsultas)(this)).ConsultarNfse(request);
            cabecalho = response.cabecalho;
            return response.ConsultarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseServicoPrestadoResponse INFSEConsultas.ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestado request) {
            return base.Channel.ConsultarNfseServicoPrestado(request);
        }
        
        public string ConsultarNfseServicoPrestado(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfseServicoPrestado request = new ConsultarNfseServicoPrestado();
            request.cabecalho = cabecalho;
            request.xmlEnvio = xmlEnvio;
            ConsultarNfseServicoPrestadoResponse response = ((INFSEConsultas)(this)).ConsultarNfseServicoPrestado(request);
            cabecalho = response.cabecalho;
            return response.ConsultarNfseServicoPrestadoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseServicoTomadoResponse INFSEConsultas.ConsultarNfseServicoTomado(ConsultarNfseServicoTomado request) {
            return base.Channel.ConsultarNfseServicoTomado(request);
        }
        
        public string ConsultarNfseServicoTomado(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfseServicoTomado request = new ConsultarNfseServicoTomado();
            request.cabecalho = cabecalho;
            request.xmlEnvio = xmlEnvio;
            ConsultarNfseServicoTomadoResponse response = ((INFSEConsultas)(this)).ConsultarNfseServicoTomado(request);
            cabecalho = response.cabecalho;
            return response.ConsultarNfseServicoTomadoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorFaixaResponse INFSEConsultas.ConsultarNfsePorFaixa(ConsultarNfsePorFaixa request) {
            return base.Channel.ConsultarNfsePorFaixa(request);
        }
        
        public string ConsultarNfsePorFaixa(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarNfsePorFaixa request = new ConsultarNfsePorFaixa();
            request.cabecalho = cabecalho;
            request.xmlEnvio = xmlEnvio;
            ConsultarNfsePorFaixaResponse response = ((INFSEConsultas)(this)).ConsultarNfsePorFaixa(request);
            cabecalho = response.cabecalho;
            return response.ConsultarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarCartaCorrecaoResponse INFSEConsultas.ConsultarCartaCorrecao(ConsultarCartaCorrecao request) {
            return base.Channel.ConsultarCartaCorrecao(request);
        }
        
        public string ConsultarCartaCorrecao(ref Cabecalho cabecalho, string xmlEnvio) {
            ConsultarCartaCorrecao request = new ConsultarCartaCorrecao();
            request.cabecalho = cabecalho;
            request.xmlEnvio = xmlEnvio;
            ConsultarCartaCorrecaoResponse response = ((INFSEConsultas)(this)).ConsultarCartaCorrecao(request);
            cabecalho = response.cabecalho;
            return response.ConsultarCartaCorrecaoResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RecepcionarLoteRps", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class RecepcionarLoteRps {
        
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
    public class RecepcionarLoteRpsResponse {
        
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
    public class EnviarLoteRpsSincrono {
        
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
    public class EnviarLoteRpsSincronoResponse {
        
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
}
