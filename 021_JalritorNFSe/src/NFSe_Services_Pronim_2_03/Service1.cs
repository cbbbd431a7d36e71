namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_03 {
    using System.ServiceModel;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EnviarLoteDeclaracaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class EnviarLoteDeclaracaoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string EnviarLoteDeclaracaoResponseResult;
        
        public EnviarLoteDeclaracaoResponse() {
        }
        
        public EnviarLoteDeclaracaoResponse(Cabecalho cabecalho, string EnviarLoteDeclaracaoResponseResult) {
            this.cabecalho = cabecalho;
            this.EnviarLoteDeclaracaoResponseResult = EnviarLoteDeclaracaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EntregarDeclaracao", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class EntregarDeclaracao {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public EntregarDeclaracao() {
        }
        
        public EntregarDeclaracao(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EntregarDeclaracaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class EntregarDeclaracaoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string EntregarDeclaracaoResponseResult;
        
        public EntregarDeclaracaoResponse() {
        }
        
        public EntregarDeclaracaoResponse(Cabecalho cabecalho, string EntregarDeclaracaoResponseResult) {
            this.cabecalho = cabecalho;
            this.EntregarDeclaracaoResponseResult = EntregarDeclaracaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EnviarLoteDeclaracaoNota", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class EnviarLoteDeclaracaoNota {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public EnviarLoteDeclaracaoNota() {
        }
        
        public EnviarLoteDeclaracaoNota(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EnviarLoteDeclaracaoNotaResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class EnviarLoteDeclaracaoNotaResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string EnviarLoteDeclaracaoNotaResponseResult;
        
        public EnviarLoteDeclaracaoNotaResponse() {
        }
        
        public EnviarLoteDeclaracaoNotaResponse(Cabecalho cabecalho, string EnviarLoteDeclaracaoNotaResponseResult) {
            this.cabecalho = cabecalho;
            this.EnviarLoteDeclaracaoNotaResponseResult = EnviarLoteDeclaracaoNotaResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarLoteDeclaracaoNota", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarLoteDeclaracaoNota {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public ConsultarLoteDeclaracaoNota() {
        }
        
        public ConsultarLoteDeclaracaoNota(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarLoteDeclaracaoNotaResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class ConsultarLoteDeclaracaoNotaResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ConsultarLoteDeclaracaoNotaResponseResult;
        
        public ConsultarLoteDeclaracaoNotaResponse() {
        }
        
        public ConsultarLoteDeclaracaoNotaResponse(Cabecalho cabecalho, string ConsultarLoteDeclaracaoNotaResponseResult) {
            this.cabecalho = cabecalho;
            this.ConsultarLoteDeclaracaoNotaResponseResult = ConsultarLoteDeclaracaoNotaResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class NFSEGeracaoClient : System.ServiceModel.ClientBase<INFSEGeracao>, INFSEGeracao {
        
        public NFSEGeracaoClient() {
        }
        
        public NFSEGeracaoClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public NFSEGeracaoClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSEGeracaoClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSEGeracaoClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.RecepcionarLoteRpsResponse NFSe_Services_Pronim_2_03.INFSEGeracao.RecepcionarLoteRps(NFSe_Services_Pronim_2_03.RecepcionarLoteRps request) {
            return base.Channel.RecepcionarLoteRps(request);
        }
        
        public string RecepcionarLoteRps(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.RecepcionarLoteRps inValue = new NFSe_Services_Pronim_2_03.RecepcionarLoteRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.RecepcionarLoteRpsResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).RecepcionarLoteRps(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.RecepcionarLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.RecepcionarLoteRpsResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.RecepcionarLoteRpsAsync(NFSe_Services_Pronim_2_03.RecepcionarLoteRps request) {
            return base.Channel.RecepcionarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.RecepcionarLoteRpsResponse> RecepcionarLoteRpsAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.RecepcionarLoteRps inValue = new NFSe_Services_Pronim_2_03.RecepcionarLoteRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).RecepcionarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.EnviarLoteRpsSincronoResponse NFSe_Services_Pronim_2_03.INFSEGeracao.EnviarLoteRpsSincrono(NFSe_Services_Pronim_2_03.EnviarLoteRpsSincrono request) {
            return base.Channel.EnviarLoteRpsSincrono(request);
        }
        
        public string EnviarLoteRpsSincrono(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.EnviarLoteRpsSincrono inValue = new NFSe_Services_Pronim_2_03.EnviarLoteRpsSincrono();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.EnviarLoteRpsSincronoResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).EnviarLoteRpsSincrono(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.EnviarLoteRpsSincronoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.EnviarLoteRpsSincronoResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.EnviarLoteRpsSincronoAsync(NFSe_Services_Pronim_2_03.EnviarLoteRpsSincrono request) {
            return base.Channel.EnviarLoteRpsSincronoAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.EnviarLoteRpsSincronoResponse> EnviarLoteRpsSincronoAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.EnviarLoteRpsSincrono inValue = new NFSe_Services_Pronim_2_03.EnviarLoteRpsSincrono();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).EnviarLoteRpsSincronoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.GerarNfseResponse NFSe_Services_Pronim_2_03.INFSEGeracao.GerarNfse(NFSe_Services_Pronim_2_03.GerarNfse request) {
            return base.Channel.GerarNfse(request);
        }
        
        public string GerarNfse(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.GerarNfse inValue = new NFSe_Services_Pronim_2_03.GerarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.GerarNfseResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).GerarNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.GerarNfseResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.GerarNfseResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.GerarNfseAsync(NFSe_Services_Pronim_2_03.GerarNfse request) {
            return base.Channel.GerarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.GerarNfseResponse> GerarNfseAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.GerarNfse inValue = new NFSe_Services_Pronim_2_03.GerarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).GerarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.CancelarNfseResponse NFSe_Services_Pronim_2_03.INFSEGeracao.CancelarNfse(NFSe_Services_Pronim_2_03.CancelarNfse request) {
            return base.Channel.CancelarNfse(request);
        }
        
        public string CancelarNfse(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.CancelarNfse inValue = new NFSe_Services_Pronim_2_03.CancelarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.CancelarNfseResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).CancelarNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.CancelarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.CancelarNfseResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.CancelarNfseAsync(NFSe_Services_Pronim_2_03.CancelarNfse request) {
            return base.Channel.CancelarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.CancelarNfseResponse> CancelarNfseAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.CancelarNfse inValue = new NFSe_Services_Pronim_2_03.CancelarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).CancelarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.SubstituirNfseResponse NFSe_Services_Pronim_2_03.INFSEGeracao.SubstituirNfse(NFSe_Services_Pronim_2_03.SubstituirNfse request) {
            return base.Channel.SubstituirNfse(request);
        }
        
        public string SubstituirNfse(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.SubstituirNfse inValue = new NFSe_Services_Pronim_2_03.SubstituirNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.SubstituirNfseResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).SubstituirNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.SubstituirNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.SubstituirNfseResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.SubstituirNfseAsync(NFSe_Services_Pronim_2_03.SubstituirNfse request) {
            return base.Channel.SubstituirNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.SubstituirNfseResponse> SubstituirNfseAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.SubstituirNfse inValue = new NFSe_Services_Pronim_2_03.SubstituirNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).SubstituirNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.GerarCartaCorrecaoResponse NFSe_Services_Pronim_2_03.INFSEGeracao.GerarCartaCorrecao(NFSe_Services_Pronim_2_03.GerarCartaCorrecao request) {
            return base.Channel.GerarCartaCorrecao(request);
        }
        
        public string GerarCartaCorrecao(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.GerarCartaCorrecao inValue = new NFSe_Services_Pronim_2_03.GerarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.GerarCartaCorrecaoResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).GerarCartaCorrecao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.GerarCartaCorrecaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.GerarCartaCorrecaoResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.GerarCartaCorrecaoAsync(NFSe_Services_Pronim_2_03.GerarCartaCorrecao request) {
            return base.Channel.GerarCartaCorrecaoAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.GerarCartaCorrecaoResponse> GerarCartaCorrecaoAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.GerarCartaCorrecao inValue = new NFSe_Services_Pronim_2_03.GerarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).GerarCartaCorrecaoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.CancelarCartaCorrecaoResponse NFSe_Services_Pronim_2_03.INFSEGeracao.CancelarCartaCorrecao(NFSe_Services_Pronim_2_03.CancelarCartaCorrecao request) {
            return base.Channel.CancelarCartaCorrecao(request);
        }
        
        public string CancelarCartaCorrecao(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.CancelarCartaCorrecao inValue = new NFSe_Services_Pronim_2_03.CancelarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.CancelarCartaCorrecaoResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).CancelarCartaCorrecao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.CancelarCartaCorrecaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.CancelarCartaCorrecaoResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.CancelarCartaCorrecaoAsync(NFSe_Services_Pronim_2_03.CancelarCartaCorrecao request) {
            return base.Channel.CancelarCartaCorrecaoAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.CancelarCartaCorrecaoResponse> CancelarCartaCorrecaoAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.CancelarCartaCorrecao inValue = new NFSe_Services_Pronim_2_03.CancelarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).CancelarCartaCorrecaoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.GerarManifestacaoResponse NFSe_Services_Pronim_2_03.INFSEGeracao.GerarManifestacao(NFSe_Services_Pronim_2_03.GerarManifestacao request) {
            return base.Channel.GerarManifestacao(request);
        }
        
        public string GerarManifestacao(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.GerarManifestacao inValue = new NFSe_Services_Pronim_2_03.GerarManifestacao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.GerarManifestacaoResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).GerarManifestacao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.GerarManifestacaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.GerarManifestacaoResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.GerarManifestacaoAsync(NFSe_Services_Pronim_2_03.GerarManifestacao request) {
            return base.Channel.GerarManifestacaoAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.GerarManifestacaoResponse> GerarManifestacaoAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.GerarManifestacao inValue = new NFSe_Services_Pronim_2_03.GerarManifestacao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).GerarManifestacaoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoResponse NFSe_Services_Pronim_2_03.INFSEGeracao.EnviarLoteDeclaracao(NFSe_Services_Pronim_2_03.EnviarLoteDeclaracao request) {
            return base.Channel.EnviarLoteDeclaracao(request);
        }
        
        public string EnviarLoteDeclaracao(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.EnviarLoteDeclaracao inValue = new NFSe_Services_Pronim_2_03.EnviarLoteDeclaracao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).EnviarLoteDeclaracao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.EnviarLoteDeclaracaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.EnviarLoteDeclaracaoAsync(NFSe_Services_Pronim_2_03.EnviarLoteDeclaracao request) {
            return base.Channel.EnviarLoteDeclaracaoAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoResponse> EnviarLoteDeclaracaoAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.EnviarLoteDeclaracao inValue = new NFSe_Services_Pronim_2_03.EnviarLoteDeclaracao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).EnviarLoteDeclaracaoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.EntregarDeclaracaoResponse NFSe_Services_Pronim_2_03.INFSEGeracao.EntregarDeclaracao(NFSe_Services_Pronim_2_03.EntregarDeclaracao request) {
            return base.Channel.EntregarDeclaracao(request);
        }
        
        public string EntregarDeclaracao(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.EntregarDeclaracao inValue = new NFSe_Services_Pronim_2_03.EntregarDeclaracao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.EntregarDeclaracaoResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).EntregarDeclaracao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.EntregarDeclaracaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.EntregarDeclaracaoResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.EntregarDeclaracaoAsync(NFSe_Services_Pronim_2_03.EntregarDeclaracao request) {
            return base.Channel.EntregarDeclaracaoAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.EntregarDeclaracaoResponse> EntregarDeclaracaoAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.EntregarDeclaracao inValue = new NFSe_Services_Pronim_2_03.EntregarDeclaracao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).EntregarDeclaracaoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoNotaResponse NFSe_Services_Pronim_2_03.INFSEGeracao.EnviarLoteDeclaracaoNota(NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoNota request) {
            return base.Channel.EnviarLoteDeclaracaoNota(request);
        }
        
        public string EnviarLoteDeclaracaoNota(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoNota inValue = new NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoNota();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoNotaResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).EnviarLoteDeclaracaoNota(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.EnviarLoteDeclaracaoNotaResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoNotaResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.EnviarLoteDeclaracaoNotaAsync(NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoNota request) {
            return base.Channel.EnviarLoteDeclaracaoNotaAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoNotaResponse> EnviarLoteDeclaracaoNotaAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoNota inValue = new NFSe_Services_Pronim_2_03.EnviarLoteDeclaracaoNota();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).EnviarLoteDeclaracaoNotaAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.EntregarDeclaracaoResponse NFSe_Services_Pronim_2_03.INFSEGeracao.EntregarDeclaracaoNota(NFSe_Services_Pronim_2_03.EntregarDeclaracao request) {
            return base.Channel.EntregarDeclaracaoNota(request);
        }
        
        public string EntregarDeclaracaoNota(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.EntregarDeclaracao inValue = new NFSe_Services_Pronim_2_03.EntregarDeclaracao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.EntregarDeclaracaoResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).EntregarDeclaracaoNota(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.EntregarDeclaracaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.EntregarDeclaracaoResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.EntregarDeclaracaoNotaAsync(NFSe_Services_Pronim_2_03.EntregarDeclaracao request) {
            return base.Channel.EntregarDeclaracaoNotaAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.EntregarDeclaracaoResponse> EntregarDeclaracaoNotaAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.EntregarDeclaracao inValue = new NFSe_Services_Pronim_2_03.EntregarDeclaracao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).EntregarDeclaracaoNotaAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        NFSe_Services_Pronim_2_03.ConsultarLoteDeclaracaoNotaResponse NFSe_Services_Pronim_2_03.INFSEGeracao.ConsultarDeclaracaoNota(NFSe_Services_Pronim_2_03.ConsultarLoteDeclaracaoNota request) {
            return base.Channel.ConsultarDeclaracaoNota(request);
        }
        
        public string ConsultarDeclaracaoNota(ref Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.ConsultarLoteDeclaracaoNota inValue = new NFSe_Services_Pronim_2_03.ConsultarLoteDeclaracaoNota();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            NFSe_Services_Pronim_2_03.ConsultarLoteDeclaracaoNotaResponse retVal = ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).ConsultarDeclaracaoNota(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.ConsultarLoteDeclaracaoNotaResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.ConsultarLoteDeclaracaoNotaResponse> NFSe_Services_Pronim_2_03.INFSEGeracao.ConsultarDeclaracaoNotaAsync(NFSe_Services_Pronim_2_03.ConsultarLoteDeclaracaoNota request) {
            return base.Channel.ConsultarDeclaracaoNotaAsync(request);
        }
        
        public System.Threading.Tasks.Task<NFSe_Services_Pronim_2_03.ConsultarLoteDeclaracaoNotaResponse> ConsultarDeclaracaoNotaAsync(Cabecalho cabecalho, string xmlEnvio) {
            NFSe_Services_Pronim_2_03.ConsultarLoteDeclaracaoNota inValue = new NFSe_Services_Pronim_2_03.ConsultarLoteDeclaracaoNota();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            return ((NFSe_Services_Pronim_2_03.INFSEGeracao)(this)).ConsultarDeclaracaoNotaAsync(inValue);
        }
    }
}
