namespace Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_ConsultarNfsePorRps_Hom {
    using System.Xml.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class hConsultarNfsePorRpsSoapPortClient : System.ServiceModel.ClientBase<hConsultarNfsePorRpsSoapPort>, hConsultarNfsePorRpsSoapPort {
        
        public hConsultarNfsePorRpsSoapPortClient() {
        }
        
        public hConsultarNfsePorRpsSoapPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public hConsultarNfsePorRpsSoapPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public hConsultarNfsePorRpsSoapPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public hConsultarNfsePorRpsSoapPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ExecuteResponse hConsultarNfsePorRpsSoapPort.Execute(ExecuteRequest request) {
            return base.Channel.Execute(request);
        }
        
        public string Execute(string Entrada) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Entrada = Entrada;
            ExecuteResponse retVal = ((hConsultarNfsePorRpsSoapPort)(this)).Execute(inValue);
            return retVal.Resposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ExecuteResponse> hConsultarNfsePorRpsSoapPort.ExecuteAsync(ExecuteRequest request) {
            return base.Channel.ExecuteAsync(request);
        }
        
        public System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(string Entrada) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Entrada = Entrada;
            return ((hConsultarNfsePorRpsSoapPort)(this)).ExecuteAsync(inValue);
        }
    }
}
