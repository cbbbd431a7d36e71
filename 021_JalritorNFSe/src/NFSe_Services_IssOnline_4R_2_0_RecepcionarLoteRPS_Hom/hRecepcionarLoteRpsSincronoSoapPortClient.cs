namespace Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_RecepcionarLoteRPS_Hom {
    using System.Xml.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class hRecepcionarLoteRpsSincronoSoapPortClient : System.ServiceModel.ClientBase<hRecepcionarLoteRpsSincronoSoapPort>, hRecepcionarLoteRpsSincronoSoapPort {
        
        public hRecepcionarLoteRpsSincronoSoapPortClient() {
        }
        
        public hRecepcionarLoteRpsSincronoSoapPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public hRecepcionarLoteRpsSincronoSoapPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public hRecepcionarLoteRpsSincronoSoapPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public hRecepcionarLoteRpsSincronoSoapPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ExecuteResponse hRecepcionarLoteRpsSincronoSoapPort.Execute(ExecuteRequest request) {
            return base.Channel.Execute(request);
        }
        
        public string Execute(string Entrada) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Entrada = Entrada;
            ExecuteResponse retVal = ((hRecepcionarLoteRpsSincronoSoapPort)(this)).Execute(inValue);
            return retVal.Resposta;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ExecuteResponse> hRecepcionarLoteRpsSincronoSoapPort.ExecuteAsync(ExecuteRequest request) {
            return base.Channel.ExecuteAsync(request);
        }
        
        public System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(string Entrada) {
            ExecuteRequest inValue = new ExecuteRequest();
            inValue.Entrada = Entrada;
            return ((hRecepcionarLoteRpsSincronoSoapPort)(this)).ExecuteAsync(inValue);
        }
    }
}
