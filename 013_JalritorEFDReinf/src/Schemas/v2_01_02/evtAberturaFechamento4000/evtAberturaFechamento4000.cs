// Layout classes of the official EFD-Reinf 2.01.02 R-4099 (evtFech) schemas, with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.evtAberturaFechamento4000
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evt4099FechamentoDirf/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evt4099FechamentoDirf/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// A null evtFech makes the serializer write an empty Reinf root.
        /// </summary>
        public ReinfEvtFech evtFech { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evt4099FechamentoDirf/v2_01_02")]
    public partial class ReinfEvtFech
    {
        /// <summary>
        /// Sections are written in the order ideEvento, ideContri, ideRespInf, infoFech. Any null
        /// section is omitted.
        /// </summary>
        public ReinfEvtFechIdeEvento ideEvento { get; set; }
        public ReinfEvtFechIdeContri ideContri { get; set; }
        public ReinfEvtFechIdeRespInf ideRespInf { get; set; }
        public ReinfEvtFechInfoFech infoFech { get; set; }
        /// <summary>
        /// An xs:ID-typed attribute on the evtFech start tag.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="ID")]
        public string id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evt4099FechamentoDirf/v2_01_02")]
    public partial class ReinfEvtFechIdeEvento
    {
        public string perApur { get; set; }
        /// <summary>
        /// tpAmb and procEmi are bytes here, so both are always written, as 0 when unset, and
        /// reading fails outside 0 to 255.
        /// </summary>
        public byte tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evt4099FechamentoDirf/v2_01_02")]
    public partial class ReinfEvtFechIdeContri
    {
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evt4099FechamentoDirf/v2_01_02")]
    public partial class ReinfEvtFechIdeRespInf
    {
        /// <summary>
        /// Each of the four strings is omitted when null, so ideRespInf can go out with only some
        /// of its elements.
        /// </summary>
        public string nmResp { get; set; }
        public string cpfResp { get; set; }
        public string telefone { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evt4099FechamentoDirf/v2_01_02")]
    public partial class ReinfEvtFechInfoFech
    {
        /// <summary>
        /// fechRet is a byte, so it is always written, as 0 when left unset.
        /// </summary>
        public byte fechRet { get; set; }
    }
}
