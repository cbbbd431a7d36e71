namespace Jalritor.NFS_e.NFSe_Services_Abaco_1_0_ConsultarNFSe {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfse.Execute", WrapperNamespace="http://www.e-nfs.com.br", IsWrapped=true)]
    public class ExecuteRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.e-nfs.com.br", Order=0)]
        public string Nfsecabecmsg;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.e-nfs.com.br", Order=1)]
        public string Nfsedadosmsg;
        
        public ExecuteRequest() {
        }
        
        public ExecuteRequest(string Nfsecabecmsg, string Nfsedadosmsg) {
            this.Nfsecabecmsg = Nfsecabecmsg;
            this.Nfsedadosmsg = Nfsedadosmsg;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfse.ExecuteResponse", WrapperNamespace="http://www.e-nfs.com.br", IsWrapped=true)]
    public class ExecuteResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.e-nfs.com.br", Order=0)]
        public string Outputxml;
        
        public ExecuteResponse() {
        }
        
        public ExecuteResponse(string Outputxml) {
            this.Outputxml = Outputxml;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class ConsultarNfseSoapPortClient : System.ServiceModel.ClientBase<ConsultarNfseSoapPort>, ConsultarNfseSoapPort {
        
        public ConsultarNfseSoapPortClient() {
        }
        
        public ConsultarNfseSoapPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public ConsultarNfseSoapPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ConsultarNfseSoapPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ConsultarNfseSoapPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ExecuteResponse ConsultarNfseSoapPort.Execute(ExecuteRequest request) {
            return base.Channel.Execute(request);
        }
        
        public string Execute(string Nfsecabecmsg, string Nfsedadosmsg) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Nfsecabecmsg = Nfsecabecmsg;
            inValue.Nfsedadosmsg = Nfsedadosmsg;
            ExecuteResponse retVal = ((ConsultarNfseSoapPort)(this)).Execute(inValue);
            return retVal.Outputxml;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ExecuteResponse> ConsultarNfseSoapPort.ExecuteAsync(ExecuteRequest request) {
            return base.Channel.ExecuteAsync(request);
        }
        
        public System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(string Nfsecabecmsg, string Nfsedadosmsg) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Nfsecabecmsg = Nfsecabecmsg;
            inValue.Nfsedadosmsg = Nfsedadosmsg;
            return ((ConsultarNfseSoapPort)(this)).ExecuteAsync(inValue);
        }
    }
}
