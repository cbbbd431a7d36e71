using System.Xml.Serialization;

namespace Jalritor.NFS_e.Equiplano_1_00.Serializacao.EnviarLoteRpsEnvio {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.equiplano.com.br/esnfs/tipos")]
    public partial class tcDeducao {
        
        private decimal vlDeducaoField;
        
        private string dsJustificativaDeducaoField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public decimal vlDeducao {
            get {
                return this.vlDeducaoField;
            }
            set {
                this.vlDeducaoField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string dsJustificativaDeducao {
            get {
                return this.dsJustificativaDeducaoField;
            }
            set {
                this.dsJustificativaDeducaoField = value;
            }
        }
    }
}
