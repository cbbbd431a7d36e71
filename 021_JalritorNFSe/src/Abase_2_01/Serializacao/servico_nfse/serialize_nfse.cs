using System;
using System.Xml.Serialization;

// 
// Este código-fonte foi gerado automaticamente por xsd, Versão=4.6.1055.0.
// 


namespace Jalritor.NFS_e.Abase_2_01.Serializacao.servico_nfse {
    using System.Xml.Serialization;

    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://nfse.abase.com.br/nfse.xsd")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://nfse.abase.com.br/nfse.xsd", IsNullable=false)]
    public class ListaMensagemRetornoLote {
        
        private tcMensagemRetornoLote[] mensagemRetornoField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("MensagemRetorno")]
        public tcMensagemRetornoLote[] MensagemRetorno {
            get {
                return this.mensagemRetornoField;
            }
            set {
                this.mensagemRetornoField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://nfse.abase.com.br/nfse.xsd")]
    public class tcRetCancelamento {
        
        private tcCancelamentoNfse nfseCancelamentoField;

        /// <remarks/>
        public tcCancelamentoNfse NfseCancelamento {
            get {
                return this.nfseCancelamentoField;
            }
            set {
                this.nfseCancelamentoField = value;
            }
        }
    }
}
