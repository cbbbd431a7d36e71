namespace Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class mConsultaNFSePorRPSRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="mConsultaNFSePorRPS", Namespace="http://tempuri.org/", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequestBody Body;
        
        public mConsultaNFSePorRPSRequest() {
        }
        
        public mConsultaNFSePorRPSRequest(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequestBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class mConsultaNFSePorRPSRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string remessa;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string cabecalho;
        
        public mConsultaNFSePorRPSRequestBody() {
        }
        
        public mConsultaNFSePorRPSRequestBody(string remessa, string cabecalho) {
            this.remessa = remessa;
            this.cabecalho = cabecalho;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class mConsultaNFSePorRPSResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="mConsultaNFSePorRPSResponse", Namespace="http://tempuri.org/", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSResponseBody Body;
        
        public mConsultaNFSePorRPSResponse() {
        }
        
        public mConsultaNFSePorRPSResponse(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSResponseBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class mConsultaNFSePorRPSResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string mConsultaNFSePorRPSResult;
        
        public mConsultaNFSePorRPSResponseBody() {
        }
        
        public mConsultaNFSePorRPSResponseBody(string mConsultaNFSePorRPSResult) {
            this.mConsultaNFSePorRPSResult = mConsultaNFSePorRPSResult;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class ConsultaNFSePorRPSSoapClient : System.ServiceModel.ClientBase<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.ConsultaNFSePorRPSSoap>, Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.ConsultaNFSePorRPSSoap {

        public ConsultaNFSePorRPSSoapClient() {
        }

        public ConsultaNFSePorRPSSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }

        public ConsultaNFSePorRPSSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public ConsultaNFSePorRPSSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public ConsultaNFSePorRPSSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSResponse Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.ConsultaNFSePorRPSSoap.mConsultaNFSePorRPS(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequest request) {
            return base.Channel.mConsultaNFSePorRPS(request);
        }
        
        public string mConsultaNFSePorRPS(string remessa, string cabecalho) {
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequest inValue = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequestBody();
            inValue.Body.remessa = remessa;
            inValue.Body.cabecalho = cabecalho;
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.ConsultaNFSePorRPSSoap)(this)).mConsultaNFSePorRPS(inValue);
            return retVal.Body.mConsultaNFSePorRPSResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSResponse> Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.ConsultaNFSePorRPSSoap.mConsultaNFSePorRPSAsync(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequest request) {
            return base.Channel.mConsultaNFSePorRPSAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSResponse> mConsultaNFSePorRPSAsync(string remessa, string cabecalho) {
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequest inValue = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequestBody();
            inValue.Body.remessa = remessa;
            inValue.Body.cabecalho = cabecalho;
            return ((Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.ConsultaNFSePorRPSSoap)(this)).mConsultaNFSePorRPSAsync(inValue);
        }
    }
}
