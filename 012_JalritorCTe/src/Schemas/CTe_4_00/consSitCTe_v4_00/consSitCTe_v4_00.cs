// Layout classes of the official CT-e 4.00 status query schemas, with only the members the code uses.
namespace Jalritor.CT_e.Schemas.CTe_4_00.consSitCTe_v4_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("consSitCTe", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class TConsSitCTe
    {
        /// <summary>
        /// An enum is a value type, so tpAmb is always written; left unset it is Item1 and goes out
        /// as "1" through the XmlEnum mapping below.
        /// </summary>
        public EnvironmentType tpAmb { get; set; }
        /// <summary>
        /// The initializer makes "CONSULTAR" the text written unless a caller replaces it; setting
        /// null would leave the element out.
        /// </summary>
        public string xServ { get; set; } = "CONSULTAR";
        public string chCTe { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum EnvironmentType
    {
        /// <summary>
        /// Underlying value 0, so this member is also the default.
        /// </summary>
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }
}
