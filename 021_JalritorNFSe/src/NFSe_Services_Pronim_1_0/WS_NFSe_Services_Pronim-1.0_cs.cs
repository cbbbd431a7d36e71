namespace Jalritor.NFS_e.NFSe_Services_Pronim_1_0
{
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarCartaCorrecao", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarCartaCorrecao
    {
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public GerarCartaCorrecao()
        {
        }
        
        public GerarCartaCorrecao(Cabecalho cabecalho, string xmlEnvio)
        {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarCartaCorrecaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarCartaCorrecaoResponse
    {
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string GerarCartaCorrecaoResponseResult;
        
        public GerarCartaCorrecaoResponse()
        {
        }
        
        public GerarCartaCorrecaoResponse(Cabecalho cabecalho, string GerarCartaCorrecaoResponseResult)
        {
            this.cabecalho = cabecalho;
            this.GerarCartaCorrecaoResponseResult = GerarCartaCorrecaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelarCartaCorrecao", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CancelarCartaCorrecao
    {
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public CancelarCartaCorrecao()
        {
        }
        
        public CancelarCartaCorrecao(Cabecalho cabecalho, string xmlEnvio)
        {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelarCartaCorrecaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CancelarCartaCorrecaoResponse
    {
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string CancelarCartaCorrecaoResponseResult;
        
        public CancelarCartaCorrecaoResponse()
        {
        }
        
        public CancelarCartaCorrecaoResponse(Cabecalho cabecalho, string CancelarCartaCorrecaoResponseResult)
        {
            this.cabecalho = cabecalho;
            this.CancelarCartaCorrecaoResponseResult = CancelarCartaCorrecaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarManifestacao", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarManifestacao
    {
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;
        
        public GerarManifestacao()
        {
        }
        
        public GerarManifestacao(Cabecalho cabecalho, string xmlEnvio)
        {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarManifestacaoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GerarManifestacaoResponse
    {
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string GerarManifestacaoResponseResult;
        
        public GerarManifestacaoResponse()
        {
        }
        
        public GerarManifestacaoResponse(Cabecalho cabecalho, string GerarManifestacaoResponseResult)
        {
            this.cabecalho = cabecalho;
            this.GerarManifestacaoResponseResult = GerarManifestacaoResponseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class NFSEGeracaoClient : System.ServiceModel.ClientBase<INFSEGeracao>, INFSEGeracao
    {
        
        public NFSEGeracaoClient()
        {
        }
        
        public NFSEGeracaoClient(string endpointConfigurationName) : 
                base(endpointConfigurationName)
        {
        }
        
        public NFSEGeracaoClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }
        
        public NFSEGeracaoClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }
        
        public NFSEGeracaoClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress)
        {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RecepcionarLoteRpsResponse INFSEGeracao.RecepcionarLoteRps(RecepcionarLoteRps request)
        {
            return base.Channel.RecepcionarLoteRps(request);
        }
        
        public string RecepcionarLoteRps(ref Cabecalho cabecalho, string xmlEnvio)
        {
            RecepcionarLoteRps inValue = new RecepcionarLoteRps();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            RecepcionarLoteRpsResponse retVal = ((INFSEGeracao)(this)).RecepcionarLoteRps(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.RecepcionarLoteRpsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        EnviarLoteRpsSincronoResponse INFSEGeracao.EnviarLoteRpsSincrono(EnviarLoteRpsSincrono request)
        {
            return base.Channel.EnviarLoteRpsSincrono(request);
        }
        
        public string EnviarLoteRpsSincrono(ref Cabecalho cabecalho, string xmlEnvio)
        {
            EnviarLoteRpsSincrono inValue = new EnviarLoteRpsSincrono();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            EnviarLoteRpsSincronoResponse retVal = ((INFSEGeracao)(this)).EnviarLoteRpsSincrono(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.EnviarLoteRpsSincronoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GerarNfseResponse INFSEGeracao.GerarNfse(GerarNfse request)
        {
            return base.Channel.GerarNfse(request);
        }
        
        public string GerarNfse(ref Cabecalho cabecalho, string xmlEnvio)
        {
            GerarNfse inValue = new GerarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            GerarNfseResponse retVal = ((INFSEGeracao)(this)).GerarNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.GerarNfseResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CancelarNfseResponse INFSEGeracao.CancelarNfse(CancelarNfse request)
        {
            return base.Channel.CancelarNfse(request);
        }
        
        public string CancelarNfse(ref Cabecalho cabecalho, string xmlEnvio)
        {
            CancelarNfse inValue = new CancelarNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            CancelarNfseResponse retVal = ((INFSEGeracao)(this)).CancelarNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.CancelarNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SubstituirNfseResponse INFSEGeracao.SubstituirNfse(SubstituirNfse request)
        {
            return base.Channel.SubstituirNfse(request);
        }
        
        public string SubstituirNfse(ref Cabecalho cabecalho, string xmlEnvio)
        {
            SubstituirNfse inValue = new SubstituirNfse();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            SubstituirNfseResponse retVal = ((INFSEGeracao)(this)).SubstituirNfse(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.SubstituirNfseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GerarCartaCorrecaoResponse INFSEGeracao.GerarCartaCorrecao(GerarCartaCorrecao request)
        {
            return base.Channel.GerarCartaCorrecao(request);
        }
        
        public string GerarCartaCorrecao(ref Cabecalho cabecalho, string xmlEnvio)
        {
            GerarCartaCorrecao inValue = new GerarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            GerarCartaCorrecaoResponse retVal = ((INFSEGeracao)(this)).GerarCartaCorrecao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.GerarCartaCorrecaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CancelarCartaCorrecaoResponse INFSEGeracao.CancelarCartaCorrecao(CancelarCartaCorrecao request)
        {
            return base.Channel.CancelarCartaCorrecao(request);
        }
        
        public string CancelarCartaCorrecao(ref Cabecalho cabecalho, string xmlEnvio)
        {
            CancelarCartaCorrecao inValue = new CancelarCartaCorrecao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            CancelarCartaCorrecaoResponse retVal = ((INFSEGeracao)(this)).CancelarCartaCorrecao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.CancelarCartaCorrecaoResponseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GerarManifestacaoResponse INFSEGeracao.GerarManifestacao(GerarManifestacao request)
        {
            return base.Channel.GerarManifestacao(request);
        }
        
        public string GerarManifestacao(ref Cabecalho cabecalho, string xmlEnvio)
        {
            GerarManifestacao inValue = new GerarManifestacao();
            inValue.cabecalho = cabecalho;
            inValue.xmlEnvio = xmlEnvio;
            GerarManifestacaoResponse retVal = ((INFSEGeracao)(this)).GerarManifestacao(inValue);
            cabecalho = retVal.cabecalho;
            return retVal.GerarManifestacaoResponseResult;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class NFSeIntegracaoDEISSClient : System.ServiceModel.ClientBase<INFSeIntegracaoDEISS>, INFSeIntegracaoDEISS
    {
        
        public NFSeIntegracaoDEISSClient()
        {
        }
        
        public NFSeIntegracaoDEISSClient(string endpointConfigurationName) : 
                base(endpointConfigurationName)
        {
        }
        
        public NFSeIntegracaoDEISSClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }
        
        public NFSeIntegracaoDEISSClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }
        
        public NFSeIntegracaoDEISSClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress)
        {
        }
        
        public string ConsultarNFSeDEISS(string xml)
        {
            return base.Channel.ConsultarNFSeDEISS(xml);
        }
        
        public string ObterNotasDEISS(string xml)
        {
            return base.Channel.ObterNotasDEISS(xml);
        }
        
        public string ConsultarNotasFaltantesNFSeDEISS(string xml)
        {
            return base.Channel.ConsultarNotasFaltantesNFSeDEISS(xml);
        }
        
        public string ConsultarTodasNotasPorPeriodo(string xml)
        {
            return base.Channel.ConsultarTodasNotasPorPeriodo(xml);
        }
    }
}
