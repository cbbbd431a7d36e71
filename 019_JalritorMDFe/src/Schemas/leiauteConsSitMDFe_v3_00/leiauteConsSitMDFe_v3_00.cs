// Layout classes of the official MDF-e 3.00 schemas, with only the members the code uses.
namespace Jalritor.MDF_e.Schemas.leiauteConsSitMDFe_v3_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    [System.Xml.Serialization.XmlRootAttribute("consSitMDFe", Namespace="http://www.portalfiscal.inf.br/mdfe", IsNullable=false)]
    public partial class TConsSitMDFe
    {
        public TAmb tpAmb { get; set; }
        /// <summary>
        /// Defaults to "CONSULTAR", so a new query object needs only the environment, key and
        /// version.
        /// </summary>
        public string xServ { get; set; } = "CONSULTAR";
        public string chMDFe { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
    }

    /// <summary>
    /// Declared inside this namespace, so tpAmb here binds to this enum and not to the shared
    /// Jalritor.MDF_e.Schemas.TAmb, though both write "1" and "2".
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TAmb
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }
}
