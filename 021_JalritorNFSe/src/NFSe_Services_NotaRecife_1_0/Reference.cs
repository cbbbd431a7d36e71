namespace Jalritor.NFS_e.NFSe_Services_NotaRecife_1_0
{


    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfseRequest", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class ConsultarNfseRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string inputXML;
        public ConsultarNfseRequest()
        {
        }
        public ConsultarNfseRequest(string inputXML)
        {
            this.inputXML = inputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfseResponse", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class ConsultarNfseResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string outputXML;
        public ConsultarNfseResponse()
        {
        }
        public ConsultarNfseResponse(string outputXML)
        {
            this.outputXML = outputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorRpsRequest", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class ConsultarNfsePorRpsRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string inputXML;
        public ConsultarNfsePorRpsRequest()
        {
        }
        public ConsultarNfsePorRpsRequest(string inputXML)
        {
            this.inputXML = inputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorRpsResponse", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class ConsultarNfsePorRpsResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string outputXML;
        public ConsultarNfsePorRpsResponse()
        {
        }
        public ConsultarNfsePorRpsResponse(string outputXML)
        {
            this.outputXML = outputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarLoteRpsRequest", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class ConsultarLoteRpsRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string inputXML;
        public ConsultarLoteRpsRequest()
        {
        }
        public ConsultarLoteRpsRequest(string inputXML)
        {
            this.inputXML = inputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarLoteRpsResponse", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class ConsultarLoteRpsResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string outputXML;
        public ConsultarLoteRpsResponse()
        {
        }
        public ConsultarLoteRpsResponse(string outputXML)
        {
            this.outputXML = outputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarSituacaoLoteRpsRequest", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class ConsultarSituacaoLoteRpsRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string inputXML;
        public ConsultarSituacaoLoteRpsRequest()
        {
        }
        public ConsultarSituacaoLoteRpsRequest(string inputXML)
        {
            this.inputXML = inputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarSituacaoLoteRpsResponse", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class ConsultarSituacaoLoteRpsResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string outputXML;
        public ConsultarSituacaoLoteRpsResponse()
        {
        }
        public ConsultarSituacaoLoteRpsResponse(string outputXML)
        {
            this.outputXML = outputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RecepcionarLoteRpsRequest", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class RecepcionarLoteRpsRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string inputXML;
        public RecepcionarLoteRpsRequest()
        {
        }
        public RecepcionarLoteRpsRequest(string inputXML)
        {
            this.inputXML = inputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RecepcionarLoteRpsResponse", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class RecepcionarLoteRpsResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string outputXML;
        public RecepcionarLoteRpsResponse()
        {
        }
        public RecepcionarLoteRpsResponse(string outputXML)
        {
            this.outputXML = outputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelarNfseRequest", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class CancelarNfseRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string inputXML;
        public CancelarNfseRequest()
        {
        }
        public CancelarNfseRequest(string inputXML)
        {
            this.inputXML = inputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelarNfseResponse", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class CancelarNfseResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string outputXML;
        public CancelarNfseResponse()
        {
        }
        public CancelarNfseResponse(string outputXML)
        {
            this.outputXML = outputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarNfseRequest", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class GerarNfseRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string inputXML;
        public GerarNfseRequest()
        {
        }
        public GerarNfseRequest(string inputXML)
        {
            this.inputXML = inputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarNfseResponse", WrapperNamespace="http://nfse.recife.pe.gov.br/", IsWrapped=true)]
    public class GerarNfseResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://nfse.recife.pe.gov.br/", Order=0)]
        public string outputXML;
        public GerarNfseResponse()
        {
        }
        public GerarNfseResponse(string outputXML)
        {
            this.outputXML = outputXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class Nfse_v01SoapClient : System.ServiceModel.ClientBase<Nfse_v01Soap>, Nfse_v01Soap
    {
        #region Construtores

        public Nfse_v01SoapClient()
        {
        }

        public Nfse_v01SoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName)
        {
        }

        public Nfse_v01SoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }

        public Nfse_v01SoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }

        public Nfse_v01SoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress)
        {
        }
        #endregion

        #region Métodos

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseResponse Nfse_v01Soap.ConsultarNfse(ConsultarNfseRequest request)
        {
            return base.Channel.ConsultarNfse(request);
        }

        public string ConsultarNfse(string inputXML)
        {
            var consultarNfseRequest = new ConsultarNfseRequest();
            consultarNfseRequest.inputXML = inputXML;
            var p = ((Nfse_v01Soap)this).ConsultarNfse(consultarNfseRequest);
            return p.outputXML;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseResponse> Nfse_v01Soap.
                ConsultarNfseAsync(ConsultarNfseRequest request)
        {
            return base.Channel.ConsultarNfseAsync(request);
        }

        public System.Threading.Tasks.Task<ConsultarNfseResponse> ConsultarNfseAsync(string inputXML)
        {
            var consultarNfseRequest = new ConsultarNfseRequest();
            consultarNfseRequest.inputXML = inputXML;
            return ((Nfse_v01Soap)(this)).ConsultarNfseAsync(consultarNfseRequest);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorRpsResponse Nfse_v01Soap.
                ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request)
        {
            return base.Channel.ConsultarNfsePorRps(request);
        }

        public string ConsultarNfsePorRps(string inputXML)
        {
            var consultarNfsePorRpsRequest = new ConsultarNfsePorRpsRequest();
            consultarNfsePorRpsRequest.inputXML = inputXML;
            var p = ((Nfse_v01Soap)this).ConsultarNfsePorRps(consultarNfsePorRpsRequest);
            return p.outputXML;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> Nfse_v01Soap.
                ConsultarNfsePorRpsAsync(ConsultarNfsePorRpsRequest request)
        {
            return base.Channel.ConsultarNfsePorRpsAsync(request);
        }

        public System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> 
                ConsultarNfsePorRpsAsync(string inputXML)
        {
            var consultarNfsePorRpsRequest = new ConsultarNfsePorRpsRequest();
            consultarNfsePorRpsRequest.inputXML = inputXML;
            return ((Nfse_v01Soap)(this)).ConsultarNfsePorRpsAsync(consultarNfsePorRpsRequest);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarLoteRpsResponse Nfse_v01Soap.ConsultarLoteRps(ConsultarLoteRpsRequest request)
        {
            return base.Channel.ConsultarLoteRps(request);
        }

        public string ConsultarLoteRps(string inputXML)
        {
            var consultarLoteRpsRequest = new ConsultarLoteRpsRequest();
            consultarLoteRpsRequest.inputXML = inputXML;
            var p = ((Nfse_v01Soap)this).ConsultarLoteRps(consultarLoteRpsRequest);
            return p.outputXML;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarLoteRpsResponse> Nfse_v01Soap.
                ConsultarLoteRpsAsync(ConsultarLoteRpsRequest request)
        {
            return base.Channel.ConsultarLoteRpsAsync(request);
        }

        public System.Threading.Tasks.Task<ConsultarLoteRpsResponse> ConsultarLoteRpsAsync(string inputXML)
        {
            var consultarLoteRpsRequest = new ConsultarLoteRpsRequest();
            consultarLoteRpsRequest.inputXML = inputXML;
            return ((Nfse_v01Soap)(this)).ConsultarLoteRpsAsync(consultarLoteRpsRequest);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarSituacaoLoteRpsResponse Nfse_v01Soap.
                ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRpsRequest request)
        {
            return base.Channel.ConsultarSituacaoLoteRps(request);
        }

        public string ConsultarSituacaoLoteRps(string inputXML)
        {
            var consultarSituacaoLoteRpsRequest = new ConsultarSituacaoLoteRpsRequest();
            consultarSituacaoLoteRpsRequest.inputXML = inputXML;
            var p = ((Nfse_v01Soap)this).ConsultarSituacaoLoteRps(consultarSituacaoLoteRpsRequest);
            return p.outputXML;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarSituacaoLoteRpsResponse> Nfse_v01Soap.
                ConsultarSituacaoLoteRpsAsync(ConsultarSituacaoLoteRpsRequest request)
        {
            return base.Channel.ConsultarSituacaoLoteRpsAsync(request);
        }

        public System.Threading.Tasks.Task<ConsultarSituacaoLoteRpsResponse> 
                ConsultarSituacaoLoteRpsAsync(string inputXML)
        {
            var consultarSituacaoLoteRpsRequest = new ConsultarSituacaoLoteRpsRequest();
            consultarSituacaoLoteRpsRequest.inputXML = inputXML;
            return ((Nfse_v01Soap)(this)).ConsultarSituacaoLoteRpsAsync(consultarSituacaoLoteRpsRequest);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RecepcionarLoteRpsResponse Nfse_v01Soap.RecepcionarLoteRps(RecepcionarLoteRpsRequest request)
        {
            return base.Channel.RecepcionarLoteRps(request);
        }

        public string RecepcionarLoteRps(string inputXML)
        {
            var recepcionarLoteRpsRequest = new RecepcionarLoteRpsRequest();
            recepcionarLoteRpsRequest.inputXML = inputXML;
            var p = ((Nfse_v01Soap)this).RecepcionarLoteRps(recepcionarLoteRpsRequest);
            return p.outputXML;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RecepcionarLoteRpsResponse> Nfse_v01Soap.
                RecepcionarLoteRpsAsync(RecepcionarLoteRpsRequest request)
        {
            return base.Channel.RecepcionarLoteRpsAsync(request);
        }

        public System.Threading.Tasks.Task<RecepcionarLoteRpsResponse> 
                RecepcionarLoteRpsAsync(string inputXML)
        {
            var recepcionarLoteRpsRequest = new RecepcionarLoteRpsRequest();
            recepcionarLoteRpsRequest.inputXML = inputXML;
            return ((Nfse_v01Soap)(this)).RecepcionarLoteRpsAsync(recepcionarLoteRpsRequest);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CancelarNfseResponse Nfse_v01Soap.CancelarNfse(CancelarNfseRequest request)
        {
            return base.Channel.CancelarNfse(request);
        }

        public string CancelarNfse(string inputXML)
        {
            var cancelarNfseRequest = new CancelarNfseRequest();
            cancelarNfseRequest.inputXML = inputXML;
            var p = ((Nfse_v01Soap)this).CancelarNfse(cancelarNfseRequest);
            return p.outputXML;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CancelarNfseResponse> Nfse_v01Soap.
                CancelarNfseAsync(CancelarNfseRequest request)
        {
            return base.Channel.CancelarNfseAsync(request);
        }

        public System.Threading.Tasks.Task<CancelarNfseResponse> CancelarNfseAsync(string inputXML)
        {
            var cancelarNfseRequest = new CancelarNfseRequest();
            cancelarNfseRequest.inputXML = inputXML;
            return ((Nfse_v01Soap)(this)).CancelarNfseAsync(cancelarNfseRequest);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GerarNfseResponse Nfse_v01Soap.GerarNfse(GerarNfseRequest request)
        {
            return base.Channel.GerarNfse(request);
        }

        public string GerarNfse(string inputXML)
        {
            var gerarNfseRequest = new GerarNfseRequest();
            gerarNfseRequest.inputXML = inputXML;
            var p = ((Nfse_v01Soap)this).GerarNfse(gerarNfseRequest);
            return p.outputXML;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GerarNfseResponse> Nfse_v01Soap.
                GerarNfseAsync(GerarNfseRequest request)
        {
            return base.Channel.GerarNfseAsync(request);
        }

        public System.Threading.Tasks.Task<GerarNfseResponse> GerarNfseAsync(string inputXML)
        {
            var gerarNfseRequest = new GerarNfseRequest();
            gerarNfseRequest.inputXML = inputXML;
            return ((Nfse_v01Soap)(this)).GerarNfseAsync(gerarNfseRequest);
        }
        #endregion
    }
}
