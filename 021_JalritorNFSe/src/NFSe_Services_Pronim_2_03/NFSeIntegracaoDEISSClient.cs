namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_03 {
    using System.ServiceModel;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class NFSeIntegracaoDEISSClient : System.ServiceModel.ClientBase<INFSeIntegracaoDEISS>, INFSeIntegracaoDEISS {
        
        public NFSeIntegracaoDEISSClient() {
        }
        
        public NFSeIntegracaoDEISSClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public NFSeIntegracaoDEISSClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSeIntegracaoDEISSClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public NFSeIntegracaoDEISSClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public string ConsultarNFSeDEISS(string xml) {
            return base.Channel.ConsultarNFSeDEISS(xml);
        }
        
        public System.Threading.Tasks.Task<string> ConsultarNFSeDEISSAsync(string xml) {
            return base.Channel.ConsultarNFSeDEISSAsync(xml);
        }
        
        public string ObterNotasDEISS(string xml) {
            return base.Channel.ObterNotasDEISS(xml);
        }
        
        public System.Threading.Tasks.Task<string> ObterNotasDEISSAsync(string xml) {
            return base.Channel.ObterNotasDEISSAsync(xml);
        }
        
        public string ConsultarNotasFaltantesNFSeDEISS(string xml) {
            return base.Channel.ConsultarNotasFaltantesNFSeDEISS(xml);
        }
        
        public System.Threading.Tasks.Task<string> ConsultarNotasFaltantesNFSeDEISSAsync(string xml) {
            return base.Channel.ConsultarNotasFaltantesNFSeDEISSAsync(xml);
        }
        
        public string ConsultarTodasNotasPorPeriodo(string xml) {
            return base.Channel.ConsultarTodasNotasPorPeriodo(xml);
        }
        
        public System.Threading.Tasks.Task<string> ConsultarTodasNotasPorPeriodoAsync(string xml) {
            return base.Channel.ConsultarTodasNotasPorPeriodoAsync(xml);
        }
    }
}
