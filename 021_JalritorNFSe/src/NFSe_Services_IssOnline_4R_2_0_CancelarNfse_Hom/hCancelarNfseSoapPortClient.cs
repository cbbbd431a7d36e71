namespace Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Hom {
    using System.Xml.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class hCancelarNfseSoapPortClient : System.ServiceModel.ClientBase<hCancelarNfseSoapPort>, hCancelarNfseSoapPort {
        
        public hCancelarNfseSoapPortClient() {
        }
        
        public hCancelarNfseSoapPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public hCancelarNfseSoapPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public hCancelarNfseSoapPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public hCancelarNfseSoapPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ExecuteResponse hCancelarNfseSoapPort.Execute(ExecuteRequest request) {
            return base.Channel.Execute(request);
        }
        
        public string Execute(string Entrada) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Entrada = Entrada;
            ExecuteResponse retVal = ((hCancelarNfseSoapPort)(this)).Execute(inValue);
            return retVal.Resposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ExecuteResponse> hCancelarNfseSoapPort.ExecuteAsync(ExecuteRequest request) {
            return base.Channel.ExecuteAsync(request);
        }
        
        public System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(string Entrada) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Entrada = Entrada;
            return ((hCancelarNfseSoapPort)(this)).ExecuteAsync(inValue);
        }
    }
}
