using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssDigital_1_0.Serializacao.EnvioLoteRPS
{
    
    
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://localhost:8080/WsNFe2/lote")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://localhost:8080/WsNFe2/lote", IsNullable=false)]
    public class ReqEnvioLoteRPS
    {
    
        private ReqEnvioLoteRPSCabecalho cabecalhoField;
        private tpLote loteField;
        private SignatureType signatureField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public ReqEnvioLoteRPSCabecalho Cabecalho {
            get {
                return this.cabecalhoField;
            }
            set {
                this.cabecalhoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public tpLote Lote {
            get {
                return this.loteField;
            }
            set {
                this.loteField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature {
            get {
                return this.signatureField;
            }
            set {
                this.signatureField = value;
            }
        }
    }
}
