// Layout classes of the official fiscal document schemas, with only the members the code uses.
namespace Jalritor.SAT.Schemas.CFeCancelamento {

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("CFeCanc", IsNullable=false)]
    public partial class CFeCanc {
        public cancInfCFe infCFe { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class cancInfCFe {
        public cancInfCFeIde ide { get; set; }
        public cancInfCFeEmit emit { get; set; }
        public cancInfCFeDest dest { get; set; }
        public cancInfCFeTotal total { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string chCanc { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class cancInfCFeIde {
        public string CNPJ { get; set; }
        public string signAC { get; set; }
        public string numeroCaixa { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class cancInfCFeEmit {
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class cancInfCFeDest {
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class cancInfCFeTotal {
    }
}

