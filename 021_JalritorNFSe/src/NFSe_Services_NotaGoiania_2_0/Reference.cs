namespace Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0
{


    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public class GerarNfseRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GerarNfse", Namespace="http://nfse.goiania.go.gov.br/ws/", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseRequestBody Body;

        public GerarNfseRequest()
        {
        }

        public GerarNfseRequest(Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://nfse.goiania.go.gov.br/ws/")]
    public class GerarNfseRequestBody
    {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string ArquivoXML;
        public GerarNfseRequestBody()
        {
        }
        public GerarNfseRequestBody(string ArquivoXML)
        {
            this.ArquivoXML = ArquivoXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public class GerarNfseResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GerarNfseResponse", Namespace="http://nfse.goiania.go.gov.br/ws/", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseResponseBody Body;

        public GerarNfseResponse()
        {
        }

        public GerarNfseResponse(Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://nfse.goiania.go.gov.br/ws/")]
    public class GerarNfseResponseBody
    {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string GerarNfseResult;
        public GerarNfseResponseBody()
        {
        }
        public GerarNfseResponseBody(string GerarNfseResult)
        {
            this.GerarNfseResult = GerarNfseResult;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public class ConsultarNfseRpsRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="ConsultarNfseRps", Namespace="http://nfse.goiania.go.gov.br/ws/", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsRequestBody Body;

        public ConsultarNfseRpsRequest()
        {
        }

        public ConsultarNfseRpsRequest(Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://nfse.goiania.go.gov.br/ws/")]
    public class ConsultarNfseRpsRequestBody
    {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string ArquivoXML;
        public ConsultarNfseRpsRequestBody()
        {
        }
        public ConsultarNfseRpsRequestBody(string ArquivoXML)
        {
            this.ArquivoXML = ArquivoXML;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public class ConsultarNfseRpsResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="ConsultarNfseRpsResponse", Namespace="http://nfse.goiania.go.gov.br/ws/", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsResponseBody Body;

        public ConsultarNfseRpsResponse()
        {
        }

        public ConsultarNfseRpsResponse(Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://nfse.goiania.go.gov.br/ws/")]
    public class ConsultarNfseRpsResponseBody
    {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string ConsultarNfseRpsResult;
        public ConsultarNfseRpsResponseBody()
        {
        }
        public ConsultarNfseRpsResponseBody(string ConsultarNfseRpsResult)
        {
            this.ConsultarNfseRpsResult = ConsultarNfseRpsResult;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class NFSeSoapClient : System.ServiceModel.ClientBase<NFSeSoap>, NFSeSoap
    {
        #region Construtores

        public NFSeSoapClient()
        {
        }

        public NFSeSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName)
        {
        }

        public NFSeSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }

        public NFSeSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }

        public NFSeSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress)
        {
        }
        #endregion

        #region Métodos

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseResponse Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.NFSeSoap.GerarNfse(Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseRequest request)
        {
            return base.Channel.GerarNfse(request);
        }

        public string GerarNfse(string ArquivoXML)
        {
            Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseRequest inValue = new Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseRequestBody();
            inValue.Body.ArquivoXML = ArquivoXML;
            Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseResponse retVal = ((Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.NFSeSoap)(this)).GerarNfse(inValue);
            return retVal.Body.GerarNfseResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseResponse> Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.NFSeSoap.GerarNfseAsync(Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseRequest request)
        {
            return base.Channel.GerarNfseAsync(request);
        }

        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseResponse> GerarNfseAsync(string ArquivoXML)
        {
            Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseRequest inValue = new Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.GerarNfseRequestBody();
            inValue.Body.ArquivoXML = ArquivoXML;
            return ((Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.NFSeSoap)(this)).GerarNfseAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsResponse Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.NFSeSoap.ConsultarNfseRps(Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsRequest request)
        {
            return base.Channel.ConsultarNfseRps(request);
        }

        public string ConsultarNfseRps(string ArquivoXML)
        {
            Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsRequest inValue = new Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsRequestBody();
            inValue.Body.ArquivoXML = ArquivoXML;
            Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsResponse retVal = ((Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.NFSeSoap)(this)).ConsultarNfseRps(inValue);
            return retVal.Body.ConsultarNfseRpsResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsResponse> Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.NFSeSoap.ConsultarNfseRpsAsync(Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsRequest request)
        {
            return base.Channel.ConsultarNfseRpsAsync(request);
        }

        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsResponse> ConsultarNfseRpsAsync(string ArquivoXML)
        {
            Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsRequest inValue = new Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.ConsultarNfseRpsRequestBody();
            inValue.Body.ArquivoXML = ArquivoXML;
            return ((Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0.NFSeSoap)(this)).ConsultarNfseRpsAsync(inValue);
        }
        #endregion
    }
}
