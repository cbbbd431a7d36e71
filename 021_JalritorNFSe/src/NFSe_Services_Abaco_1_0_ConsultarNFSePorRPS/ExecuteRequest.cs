namespace Jalritor.NFS_e.NFSe_Services_Abaco_1_0_ConsultarNFSePorRPS {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorRps.Execute", WrapperNamespace="http://www.e-nfs.com.br", IsWrapped=true)]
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
}
