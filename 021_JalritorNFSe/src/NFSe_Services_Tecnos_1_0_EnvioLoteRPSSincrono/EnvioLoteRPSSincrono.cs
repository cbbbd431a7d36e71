namespace Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono {


    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class mEnvioLoteRPSSincronoRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="mEnvioLoteRPSSincrono", Namespace="http://tempuri.org/", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequestBody Body;
        
        public mEnvioLoteRPSSincronoRequest() {
        }
        
        public mEnvioLoteRPSSincronoRequest(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequestBody Body) {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class mEnvioLoteRPSSincronoRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string remessa;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string cabecalho;
        
        public mEnvioLoteRPSSincronoRequestBody() {
        }
        
        public mEnvioLoteRPSSincronoRequestBody(string remessa, string cabecalho) {
            this.remessa = remessa;
            this.cabecalho = cabecalho;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class mEnvioLoteRPSSincronoResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="mEnvioLoteRPSSincronoResponse", Namespace="http://tempuri.org/", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoResponseBody Body;
        
        public mEnvioLoteRPSSincronoResponse() {
        }
        
        public mEnvioLoteRPSSincronoResponse(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoResponseBody Body) {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class mEnvioLoteRPSSincronoResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string mEnvioLoteRPSSincronoResult;
        
        public mEnvioLoteRPSSincronoResponseBody() {
        }
        
        public mEnvioLoteRPSSincronoResponseBody(string mEnvioLoteRPSSincronoResult) {
            this.mEnvioLoteRPSSincronoResult = mEnvioLoteRPSSincronoResult;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class EnvioLoteRPSSincronoSoapClient : System.ServiceModel.ClientBase<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.EnvioLoteRPSSincronoSoap>, Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.EnvioLoteRPSSincronoSoap {

        public EnvioLoteRPSSincronoSoapClient() {
        }

        public EnvioLoteRPSSincronoSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }

        public EnvioLoteRPSSincronoSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public EnvioLoteRPSSincronoSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public EnvioLoteRPSSincronoSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoResponse Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.EnvioLoteRPSSincronoSoap.mEnvioLoteRPSSincrono(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequest request) {
            return base.Channel.mEnvioLoteRPSSincrono(request);
        }
        
        public string mEnvioLoteRPSSincrono(string remessa, string cabecalho) {
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequest inValue = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequestBody();
            inValue.Body.remessa = remessa;
            inValue.Body.cabecalho = cabecalho;
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.EnvioLoteRPSSincronoSoap)(this)).mEnvioLoteRPSSincrono(inValue);
            return retVal.Body.mEnvioLoteRPSSincronoResult;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoResponse> Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.EnvioLoteRPSSincronoSoap.mEnvioLoteRPSSincronoAsync(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequest request) {
            return base.Channel.mEnvioLoteRPSSincronoAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoResponse> mEnvioLoteRPSSincronoAsync(string remessa, string cabecalho) {
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequest inValue = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequestBody();
            inValue.Body.remessa = remessa;
            inValue.Body.cabecalho = cabecalho;
            return ((Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.EnvioLoteRPSSincronoSoap)(this)).mEnvioLoteRPSSincronoAsync(inValue);
        }
    }
}
