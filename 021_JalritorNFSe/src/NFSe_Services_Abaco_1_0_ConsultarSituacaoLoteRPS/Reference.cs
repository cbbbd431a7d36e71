namespace Jalritor.NFS_e.NFSe_Services_Abaco_1_0_ConsultarSituacaoLoteRPS {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarSituacaoLoteRps.Execute", WrapperNamespace="http://www.e-nfs.com.br", IsWrapped=true)]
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
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarSituacaoLoteRps.ExecuteResponse", WrapperNamespace="http://www.e-nfs.com.br", IsWrapped=true)]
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
    public class ConsultarSituacaoLoteRpsSoapPortClient : System.ServiceModel.ClientBase<ConsultarSituacaoLoteRpsSoapPort>, ConsultarSituacaoLoteRpsSoapPort {
        
        public ConsultarSituacaoLoteRpsSoapPortClient() {
        }
        
        public ConsultarSituacaoLoteRpsSoapPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public ConsultarSituacaoLoteRpsSoapPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ConsultarSituacaoLoteRpsSoapPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ConsultarSituacaoLoteRpsSoapPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ExecuteResponse ConsultarSituacaoLoteRpsSoapPort.Execute(ExecuteRequest request) {
            return base.Channel.Execute(request);
        }
        
        public string Execute(string Nfsecabecmsg, string Nfsedadosmsg) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Nfsecabecmsg = Nfsecabecmsg;
            inValue.Nfsedadosmsg = Nfsedadosmsg;
            ExecuteResponse retVal = ((ConsultarSituacaoLoteRpsSoapPort)(this)).Execute(inValue);
            return retVal.Outputxml;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ExecuteResponse> ConsultarSituacaoLoteRpsSoapPort.ExecuteAsync(ExecuteRequest request) {
            return base.Channel.ExecuteAsync(request);
        }
        
        public System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(string Nfsecabecmsg, string Nfsedadosmsg) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Nfsecabecmsg = Nfsecabecmsg;
            inValue.Nfsedadosmsg = Nfsedadosmsg;
            return ((ConsultarSituacaoLoteRpsSoapPort)(this)).ExecuteAsync(inValue);
        }
    }
}
