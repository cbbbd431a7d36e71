namespace Jalritor.NFS_e.NFSe_Services_Thema_1_0_Cancelamento {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class NFSEcancelamentoPortTypeClient : System.ServiceModel.ClientBase<NFSEcancelamentoPortType>, NFSEcancelamentoPortType {
        
        public NFSEcancelamentoPortTypeClient() {
        }
        
        public NFSEcancelamentoPortTypeClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public NFSEcancelamentoPortTypeClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSEcancelamentoPortTypeClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSEcancelamentoPortTypeClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        cancelarNfseResponse NFSEcancelamentoPortType.cancelarNfse(cancelarNfseRequest request) {
            return base.Channel.cancelarNfse(request);
        }
        
        public string cancelarNfse(string xml) {
            cancelarNfseRequest request = new cancelarNfseRequest();
            request.xml = xml;
            cancelarNfseResponse response = ((NFSEcancelamentoPortType)(this)).cancelarNfse(request);
            return response.@return;
        }
    }
}
