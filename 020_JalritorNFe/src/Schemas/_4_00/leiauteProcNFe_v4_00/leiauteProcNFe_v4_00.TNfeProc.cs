// Layout classes of the official fiscal document schemas, with only the members the code uses.
namespace Jalritor.NF_e.Schemas._4_00.leiauteProcNFe_v4_00 {

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    [System.Xml.Serialization.XmlRootAttribute("nfeProc", Namespace="http://www.portalfiscal.inf.br/nfe", IsNullable=false)]
    public partial class TNfeProc {
        public Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFe NFe { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
    }
}

