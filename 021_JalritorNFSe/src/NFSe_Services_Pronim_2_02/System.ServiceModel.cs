namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_02 {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarNfse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarNfse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public GerarNfse() {
        }
        
        public GerarNfse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string GerarNfseResponseResult;
        
        public GerarNfseResponse() {
        }
        
        public GerarNfseResponse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string GerarNfseResponseResult) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public CancelarNfse() {
        }
        
        public CancelarNfse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string CancelarNfseResult;
        
        public CancelarNfseResponse() {
        }
        
        public CancelarNfseResponse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string CancelarNfseResult) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public SubstituirNfse() {
        }
        
        public SubstituirNfse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string SubstituirNfseResult;
        
        public SubstituirNfseResponse() {
        }
        
        public SubstituirNfseResponse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string SubstituirNfseResult) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public GerarCartaCorrecao() {
        }
        
        public GerarCartaCorrecao(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string GerarCartaCorrecaoResponseResult;
        
        public GerarCartaCorrecaoResponse() {
        }
        
        public GerarCartaCorrecaoResponse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string GerarCartaCorrecaoResponseResult) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public CancelarCartaCorrecao() {
        }
        
        public CancelarCartaCorrecao(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string CancelarCartaCorrecaoResponseResult;
        
        public CancelarCartaCorrecaoResponse() {
        }
        
        public CancelarCartaCorrecaoResponse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string CancelarCartaCorrecaoResponseResult) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public GerarManifestacao() {
        }
        
        public GerarManifestacao(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string GerarManifestacaoResponseResult;
        
        public GerarManifestacaoResponse() {
        }
        
        public GerarManifestacaoResponse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string GerarManifestacaoResponseResult) {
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
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public EnviarLoteDeclaracao() {
        }
        
        public EnviarLoteDeclaracao(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EnviarLoteDeclaracaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class EnviarLoteDeclaracaoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string EnviarLoteDeclaracaoResponseResult;
        
        public EnviarLoteDeclaracaoResponse() {
        }
        
        public EnviarLoteDeclaracaoResponse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string EnviarLoteDeclaracaoResponseResult) {
            this.cabecalho = cabecalho;
            this.EnviarLoteDeclaracaoResponseResult = EnviarLoteDeclaracaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EntregarDeclaracao", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class EntregarDeclaracao {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public EntregarDeclaracao() {
        }
        
        public EntregarDeclaracao(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EntregarDeclaracaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class EntregarDeclaracaoResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string EntregarDeclaracaoResponseResult;
        
        public EntregarDeclaracaoResponse() {
        }
        
        public EntregarDeclaracaoResponse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string EntregarDeclaracaoResponseResult) {
            this.cabecalho = cabecalho;
            this.EntregarDeclaracaoResponseResult = EntregarDeclaracaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class NFSEGeracaoClient : System.ServiceModel.ClientBase<Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao>, Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao {
        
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
        Jalritor.NFS_e.NFSe_Services_Pronim_2_02.RecepcionarLoteRpsResponse Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao.RecepcionarLoteRps(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.RecepcionarLoteRps request) {
            return base.Channel.RecepcionarLoteRps(request);
        }
        
        public string RecepcionarLoteRps(ref Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.RecepcionarLoteRps inValue = new Jalritor.NFS_e.NFSe_Services_Pronim_2_02.RecepcionarLoteRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.RecepcionarLoteRpsResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao)(this)).RecepcionarLoteRps(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.RecepcionarLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EnviarLoteRpsSincronoResponse Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao.EnviarLoteRpsSincrono(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EnviarLoteRpsSincrono request) {
            return base.Channel.EnviarLoteRpsSincrono(request);
        }
        
        public string EnviarLoteRpsSincrono(ref Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EnviarLoteRpsSincrono inValue = new Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EnviarLoteRpsSincrono();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EnviarLoteRpsSincronoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao)(this)).EnviarLoteRpsSincrono(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.EnviarLoteRpsSincronoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarNfseResponse Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao.GerarNfse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarNfse request) {
            return base.Channel.GerarNfse(request);
        }
        
        public string GerarNfse(ref Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarNfse inValue = new Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarNfseResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao)(this)).GerarNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.GerarNfseResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Pronim_2_02.CancelarNfseResponse Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao.CancelarNfse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.CancelarNfse request) {
            return base.Channel.CancelarNfse(request);
        }
        
        public string CancelarNfse(ref Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.CancelarNfse inValue = new Jalritor.NFS_e.NFSe_Services_Pronim_2_02.CancelarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.CancelarNfseResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao)(this)).CancelarNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.CancelarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Pronim_2_02.SubstituirNfseResponse Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao.SubstituirNfse(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.SubstituirNfse request) {
            return base.Channel.SubstituirNfse(request);
        }
        
        public string SubstituirNfse(ref Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.SubstituirNfse inValue = new Jalritor.NFS_e.NFSe_Services_Pronim_2_02.SubstituirNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.SubstituirNfseResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao)(this)).SubstituirNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.SubstituirNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarCartaCorrecaoResponse Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao.GerarCartaCorrecao(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarCartaCorrecao request) {
            return base.Channel.GerarCartaCorrecao(request);
        }
        
        public string GerarCartaCorrecao(ref Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarCartaCorrecao inValue = new Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarCartaCorrecaoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao)(this)).GerarCartaCorrecao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.GerarCartaCorrecaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Pronim_2_02.CancelarCartaCorrecaoResponse Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao.CancelarCartaCorrecao(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.CancelarCartaCorrecao request) {
            return base.Channel.CancelarCartaCorrecao(request);
        }
        
        public string CancelarCartaCorrecao(ref Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.CancelarCartaCorrecao inValue = new Jalritor.NFS_e.NFSe_Services_Pronim_2_02.CancelarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.CancelarCartaCorrecaoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao)(this)).CancelarCartaCorrecao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.CancelarCartaCorrecaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarManifestacaoResponse Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao.GerarManifestacao(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarManifestacao request) {
            return base.Channel.GerarManifestacao(request);
        }
        
        public string GerarManifestacao(ref Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarManifestacao inValue = new Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarManifestacao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.GerarManifestacaoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao)(this)).GerarManifestacao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.GerarManifestacaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EnviarLoteDeclaracaoResponse Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao.EnviarLoteDeclaracao(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EnviarLoteDeclaracao request) {
            return base.Channel.EnviarLoteDeclaracao(request);
        }
        
        public string EnviarLoteDeclaracao(ref Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EnviarLoteDeclaracao inValue = new Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EnviarLoteDeclaracao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EnviarLoteDeclaracaoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao)(this)).EnviarLoteDeclaracao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.EnviarLoteDeclaracaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EntregarDeclaracaoResponse Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao.EntregarDeclaracao(Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EntregarDeclaracao request) {
            return base.Channel.EntregarDeclaracao(request);
        }
        
        public string EntregarDeclaracao(ref Jalritor.NFS_e.NFSe_Services_Pronim_2_02.Cabecalho cabecalho, string xmlEnvio) {
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EntregarDeclaracao inValue = new Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EntregarDeclaracao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            Jalritor.NFS_e.NFSe_Services_Pronim_2_02.EntregarDeclaracaoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSEGeracao)(this)).EntregarDeclaracao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.EntregarDeclaracaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class NFSeIntegracaoDEISSClient : System.ServiceModel.ClientBase<Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSeIntegracaoDEISS>, Jalritor.NFS_e.NFSe_Services_Pronim_2_02.INFSeIntegracaoDEISS {
        
        public NFSeIntegracaoDEISSClient() {
        }
        
        public NFSeIntegracaoDEISSClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public NFSeIntegracaoDEISSClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSeIntegracaoDEISSClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSeIntegracaoDEISSClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public string ConsultarNFSeDEISS(string xml) {
            return base.Channel.ConsultarNFSeDEISS(xml);
        }
        
        public string ObterNotasDEISS(string xml) {
            return base.Channel.ObterNotasDEISS(xml);
        }
        
        public string ConsultarNotasFaltantesNFSeDEISS(string xml) {
            return base.Channel.ConsultarNotasFaltantesNFSeDEISS(xml);
        }
        
        public string ConsultarTodasNotasPorPeriodo(string xml) {
            return base.Channel.ConsultarTodasNotasPorPeriodo(xml);
        }
    }
}
