namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_03 {
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorRps", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class ConsultarNfsePorRps {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public Cabecalho cabecalho;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlEnvio;

        public ConsultarNfsePorRps() {
        }
        
        public ConsultarNfsePorRps(Cabecalho cabecalho, string xmlEnvio) {
            this.cabecalho = cabecalho;
            this.xmlEnvio = xmlEnvio;
        }
    }
}
