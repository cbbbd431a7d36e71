namespace Jalritor.NFS_e.NFSe_Services_Pronim_1_0 {
    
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
    public class NFSEConsultasClient : System.ServiceModel.ClientBase<NFSe_Services_Pronim_1_0.INFSEConsultas>, NFSe_Services_Pronim_1_0.INFSEConsultas {
        public NFSEConsultasClient() {
        }
        
        public NFSEConsultasClient(string endpointConfigurationName) : base(endpointConfigurationName) {
        }
        
        public NFSEConsultasClient(string endpointConfigurationName, string remoteAddress) : base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSEConsultasClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSEConsultasClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_1_0.ConsultarSituacaoLoteRpsResponse NFSe_Services_Pronim_1_0.INFSEConsultas.ConsultarSituacaoLoteRps(NFSe_Services_Pronim_1_0.ConsultarSituacaoLoteRps request) {
            return base.Channel.ConsultarSituacaoLoteRps(request);
        }
        
        public string ConsultarSituacaoLoteRps(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_1_0.ConsultarSituacaoLoteRps inValue = new NFSe_Services_Pronim_1_0.ConsultarSituacaoLoteRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_1_0.ConsultarSituacaoLoteRpsResponse retVal = ((NFSe_Services_Pronim_1_0.INFSEConsultas)(this)).ConsultarSituacaoLoteRps(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarSituacaoLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_1_0.ConsultarNfsePorRpsResponse NFSe_Services_Pronim_1_0.INFSEConsultas.ConsultarNfsePorRps(NFSe_Services_Pronim_1_0.ConsultarNfsePorRps request) {
            return base.Channel.ConsultarNfsePorRps(request);
        }
        
        public string ConsultarNfsePorRps(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_1_0.ConsultarNfsePorRps inValue = new NFSe_Services_Pronim_1_0.ConsultarNfsePorRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_1_0.ConsultarNfsePorRpsResponse retVal = ((NFSe_Services_Pronim_1_0.INFSEConsultas)(this)).ConsultarNfsePorRps(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarNfsePorRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_1_0.ConsultarLoteRpsResponse NFSe_Services_Pronim_1_0.INFSEConsultas.ConsultarLoteRps(NFSe_Services_Pronim_1_0.ConsultarLoteRps request) {
            return base.Channel.ConsultarLoteRps(request);
        }
        
        public string ConsultarLoteRps(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_1_0.ConsultarLoteRps inValue = new NFSe_Services_Pronim_1_0.ConsultarLoteRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_1_0.ConsultarLoteRpsResponse retVal = ((NFSe_Services_Pronim_1_0.INFSEConsultas)(this)).ConsultarLoteRps(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_1_0.ConsultarNfseResponse NFSe_Services_Pronim_1_0.INFSEConsultas.ConsultarNfse(NFSe_Services_Pronim_1_0.ConsultarNfse request) {
            return base.Channel.ConsultarNfse(request);
        }
        
        public string ConsultarNfse(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_1_0.ConsultarNfse inValue = new NFSe_Services_Pronim_1_0.ConsultarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_1_0.ConsultarNfseResponse retVal = ((NFSe_Services_Pronim_1_0.INFSEConsultas)(this)).ConsultarNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_1_0.ConsultarNfseServicoPrestadoResponse NFSe_Services_Pronim_1_0.INFSEConsultas.ConsultarNfseServicoPrestado(NFSe_Services_Pronim_1_0.ConsultarNfseServicoPrestado request) {
            return base.Channel.ConsultarNfseServicoPrestado(request);
        }
        
        public string ConsultarNfseServicoPrestado(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_1_0.ConsultarNfseServicoPrestado inValue = new NFSe_Services_Pronim_1_0.ConsultarNfseServicoPrestado();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_1_0.ConsultarNfseServicoPrestadoResponse retVal = ((NFSe_Services_Pronim_1_0.INFSEConsultas)(this)).ConsultarNfseServicoPrestado(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarNfseServicoPrestadoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_1_0.ConsultarNfseServicoTomadoResponse NFSe_Services_Pronim_1_0.INFSEConsultas.ConsultarNfseServicoTomado(NFSe_Services_Pronim_1_0.ConsultarNfseServicoTomado request) {
            return base.Channel.ConsultarNfseServicoTomado(request);
        }
        
        public string ConsultarNfseServicoTomado(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_1_0.ConsultarNfseServicoTomado inValue = new NFSe_Services_Pronim_1_0.ConsultarNfseServicoTomado();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_1_0.ConsultarNfseServicoTomadoResponse retVal = ((NFSe_Services_Pronim_1_0.INFSEConsultas)(this)).ConsultarNfseServicoTomado(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarNfseServicoTomadoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_1_0.ConsultarNfsePorFaixaResponse NFSe_Services_Pronim_1_0.INFSEConsultas.ConsultarNfsePorFaixa(NFSe_Services_Pronim_1_0.ConsultarNfsePorFaixa request) {
            return base.Channel.ConsultarNfsePorFaixa(request);
        }
        
        public string ConsultarNfsePorFaixa(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_1_0.ConsultarNfsePorFaixa inValue = new NFSe_Services_Pronim_1_0.ConsultarNfsePorFaixa();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_1_0.ConsultarNfsePorFaixaResponse retVal = ((NFSe_Services_Pronim_1_0.INFSEConsultas)(this)).ConsultarNfsePorFaixa(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_1_0.ConsultarCartaCorrecaoResponse NFSe_Services_Pronim_1_0.INFSEConsultas.ConsultarCartaCorrecao(NFSe_Services_Pronim_1_0.ConsultarCartaCorrecao request) {
            return base.Channel.ConsultarCartaCorrecao(request);
        }
        
        public string ConsultarCartaCorrecao(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_1_0.ConsultarCartaCorrecao inValue = new NFSe_Services_Pronim_1_0.ConsultarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_1_0.ConsultarCartaCorrecaoResponse retVal = ((NFSe_Services_Pronim_1_0.INFSEConsultas)(this)).ConsultarCartaCorrecao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarCartaCorrecaoResult;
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
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarNfse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GerarNfse {
        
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
    public class GerarNfseResponse {
        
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
    public class CancelarNfse {
        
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
    public class CancelarNfseResponse {
        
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
    public class SubstituirNfse {
        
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
    public class SubstituirNfseResponse {
        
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
}
