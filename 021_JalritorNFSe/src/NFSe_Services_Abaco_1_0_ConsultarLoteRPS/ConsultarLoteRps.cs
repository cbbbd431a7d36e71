namespace Jalritor.NFS_e.NFSe_Services_Abaco_1_0_ConsultarLoteRPS {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarLoteRps.Execute", WrapperNamespace="http://www.e-nfs.com.br", IsWrapped=true)]
    public partial class ExecuteRequest {
        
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
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarLoteRps.ExecuteResponse", WrapperNamespace="http://www.e-nfs.com.br", IsWrapped=true)]
    public partial class ExecuteResponse {
        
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
    public partial class ConsultarLoteRpsSoapPortClient : System.ServiceModel.ClientBase<ConsultarLoteRpsSoapPort>, ConsultarLoteRpsSoapPort {
        
        public ConsultarLoteRpsSoapPortClient() {
        }
        
        public ConsultarLoteRpsSoapPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public ConsultarLoteRpsSoapPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ConsultarLoteRpsSoapPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ConsultarLoteRpsSoapPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ExecuteResponse ConsultarLoteRpsSoapPort.Execute(ExecuteRequest request) {
            return base.Channel.Execute(request);
        }
        
        public string Execute(string Nfsecabecmsg, string Nfsedadosmsg) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Nfsecabecmsg = Nfsecabecmsg;
            inValue.Nfsedadosmsg = Nfsedadosmsg;
            ExecuteResponse retVal = ((ConsultarLoteRpsSoapPort)(this)).Execute(inValue);
            return retVal.Outputxml;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ExecuteResponse> ConsultarLoteRpsSoapPort.ExecuteAsync(ExecuteRequest request) {
            return base.Channel.ExecuteAsync(request);
        }
        
        public System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(string Nfsecabecmsg, string Nfsedadosmsg) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Nfsecabecmsg = Nfsecabecmsg;
            inValue.Nfsedadosmsg = Nfsedadosmsg;
            return ((ConsultarLoteRpsSoapPort)(this)).ExecuteAsync(inValue);
        }
    }
}
