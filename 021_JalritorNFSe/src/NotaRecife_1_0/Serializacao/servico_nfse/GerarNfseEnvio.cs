#pragma warning disable 1591

namespace Jalritor.NFS_e.NotaRecife_1_0.Serializacao.servico_nfse {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://nfse.recife.pe.gov.br/wsnacional/xsd/1/nfse_recife_v01.xsd")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://nfse.recife.pe.gov.br/wsnacional/xsd/1/nfse_recife_v01.xsd", IsNullable=false)]
    public class GerarNfseEnvio {
        
        private tcRps rpsField;
        
        public tcRps Rps {
            get {
                return this.rpsField;
            }
            set {
                this.rpsField = value;
            }
        }
    }
}
#pragma warning restore 1591
