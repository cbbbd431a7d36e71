namespace Jalritor.NFS_e.NFSe_Services_Abaco_1_0_ConsultarNFSePorRPS {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorRps.ExecuteResponse", WrapperNamespace="http://www.e-nfs.com.br", IsWrapped=true)]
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
    public partial class ConsultarNfsePorRpsSoapPortClient : System.ServiceModel.ClientBase<ConsultarNfsePorRpsSoapPort>, ConsultarNfsePorRpsSoapPort {
        
        public ConsultarNfsePorRpsSoapPortClient() {
        }
        
        public ConsultarNfsePorRpsSoapPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public ConsultarNfsePorRpsSoapPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ConsultarNfsePorRpsSoapPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ConsultarNfsePorRpsSoapPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ExecuteResponse ConsultarNfsePorRpsSoapPort.Execute(ExecuteRequest request) {
            return base.Channel.Execute(request);
        }
        
        public string Execute(string Nfsecabecmsg, string Nfsedadosmsg) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Nfsecabecmsg = Nfsecabecmsg;
            inValue.Nfsedadosmsg = Nfsedadosmsg;
            ExecuteResponse retVal = ((ConsultarNfsePorRpsSoapPort)(this)).Execute(inValue);
            return retVal.Outputxml;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ExecuteResponse> ConsultarNfsePorRpsSoapPort.ExecuteAsync(ExecuteRequest request) {
            return base.Channel.ExecuteAsync(request);
        }
        
        public System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(string Nfsecabecmsg, string Nfsedadosmsg) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Nfsecabecmsg = Nfsecabecmsg;
            inValue.Nfsedadosmsg = Nfsedadosmsg;
            return ((ConsultarNfsePorRpsSoapPort)(this)).ExecuteAsync(inValue);
        }
    }
}
