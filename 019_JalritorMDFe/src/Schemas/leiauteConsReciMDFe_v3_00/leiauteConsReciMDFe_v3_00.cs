// Layout classes of the official MDF-e 3.00 schemas, with only the members the code uses.
namespace Jalritor.MDF_e.Schemas.leiauteConsReciMDFe_v3_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    [System.Xml.Serialization.XmlRootAttribute("consReciMDFe", Namespace="http://www.portalfiscal.inf.br/mdfe", IsNullable=false)]
    public partial class TConsReciMDFe
    {
        public TAmb tpAmb { get; set; }
        public string nRec { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
    }
}
