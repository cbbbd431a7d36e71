namespace Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Prod {
    using System.Xml.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class CancelarNfseSoapPortClient : System.ServiceModel.ClientBase<CancelarNfseSoapPort>, CancelarNfseSoapPort {
        
        public CancelarNfseSoapPortClient() {
        }
        
        public CancelarNfseSoapPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public CancelarNfseSoapPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public CancelarNfseSoapPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public CancelarNfseSoapPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ExecuteResponse CancelarNfseSoapPort.Execute(ExecuteRequest request) {
            return base.Channel.Execute(request);
        }
        
        public string Execute(string Entrada) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Entrada = Entrada;
            ExecuteResponse retVal = ((CancelarNfseSoapPort)(this)).Execute(inValue);
            return retVal.Resposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ExecuteResponse> CancelarNfseSoapPort.ExecuteAsync(ExecuteRequest request) {
            return base.Channel.ExecuteAsync(request);
        }
        
        public System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(string Entrada) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Entrada = Entrada;
            return ((CancelarNfseSoapPort)(this)).ExecuteAsync(inValue);
        }
    }
}
