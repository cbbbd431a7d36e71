namespace Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class mConsultaNFSePorFaixaRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="mConsultaNFSePorFaixa", Namespace="http://tempuri.org/", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequestBody Body;
        
        public mConsultaNFSePorFaixaRequest() {
        }
        
        public mConsultaNFSePorFaixaRequest(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequestBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class mConsultaNFSePorFaixaRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string remessa;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string cabecalho;
        
        public mConsultaNFSePorFaixaRequestBody() {
        }
        
        public mConsultaNFSePorFaixaRequestBody(string remessa, string cabecalho) {
            this.remessa = remessa;
            this.cabecalho = cabecalho;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class mConsultaNFSePorFaixaResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="mConsultaNFSePorFaixaResponse", Namespace="http://tempuri.org/", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaResponseBody Body;
        
        public mConsultaNFSePorFaixaResponse() {
        }
        
        public mConsultaNFSePorFaixaResponse(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaResponseBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://tempuri.org/")]
    public partial class mConsultaNFSePorFaixaResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string mConsultaNFSePorFaixaResult;
        
        public mConsultaNFSePorFaixaResponseBody() {
        }
        
        public mConsultaNFSePorFaixaResponseBody(string mConsultaNFSePorFaixaResult) {
            this.mConsultaNFSePorFaixaResult = mConsultaNFSePorFaixaResult;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class ConsultaNFSePorFaixaSoapClient : System.ServiceModel.ClientBase<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.ConsultaNFSePorFaixaSoap>, Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.ConsultaNFSePorFaixaSoap {

        public ConsultaNFSePorFaixaSoapClient() {
        }

        public ConsultaNFSePorFaixaSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }

        public ConsultaNFSePorFaixaSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public ConsultaNFSePorFaixaSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public ConsultaNFSePorFaixaSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaResponse Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.ConsultaNFSePorFaixaSoap.mConsultaNFSePorFaixa(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequest request) {
            return base.Channel.mConsultaNFSePorFaixa(request);
        }
        
        public string mConsultaNFSePorFaixa(string remessa, string cabecalho) {
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequest inValue = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequestBody();
            inValue.Body.remessa = remessa;
            inValue.Body.cabecalho = cabecalho;
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.ConsultaNFSePorFaixaSoap)(this)).mConsultaNFSePorFaixa(inValue);
            return retVal.Body.mConsultaNFSePorFaixaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaResponse> Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.ConsultaNFSePorFaixaSoap.mConsultaNFSePorFaixaAsync(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequest request) {
            return base.Channel.mConsultaNFSePorFaixaAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaResponse> mConsultaNFSePorFaixaAsync(string remessa, string cabecalho) {
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequest inValue = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequestBody();
            inValue.Body.remessa = remessa;
            inValue.Body.cabecalho = cabecalho;
            return ((Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.ConsultaNFSePorFaixaSoap)(this)).mConsultaNFSePorFaixaAsync(inValue);
        }
    }
}
