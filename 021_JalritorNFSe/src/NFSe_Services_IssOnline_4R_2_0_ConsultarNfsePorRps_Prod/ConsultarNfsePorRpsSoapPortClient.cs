namespace Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_ConsultarNfsePorRps_Prod {
    using System.Xml.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class ConsultarNfsePorRpsSoapPortClient : System.ServiceModel.ClientBase<ConsultarNfsePorRpsSoapPort>, ConsultarNfsePorRpsSoapPort {
        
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
        
        public string Execute(string Entrada) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Entrada = Entrada;
            ExecuteResponse retVal = ((ConsultarNfsePorRpsSoapPort)(this)).Execute(inValue);
            return retVal.Resposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ExecuteResponse> ConsultarNfsePorRpsSoapPort.ExecuteAsync(ExecuteRequest request) {
            return base.Channel.ExecuteAsync(request);
        }
        
        public System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(string Entrada) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Entrada = Entrada;
            return ((ConsultarNfsePorRpsSoapPort)(this)).ExecuteAsync(inValue);
        }
    }
}
