// Layout classes of the official EFD-Reinf evtReabreEvPer schema (v1_05_01), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v1_05_01.evtReabreEvPer
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v1_05_01")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v1_05_01", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Left null, the serializer writes the Reinf root with no evtReabreEvPer child. Reading a
        /// document without that child leaves it null, so callers must check it before walking into
        /// it.
        /// </summary>
        public ReinfEvtReabreEvPer evtReabreEvPer { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v1_05_01")]
    public partial class ReinfEvtReabreEvPer
    {
        /// <summary>
        /// Child elements are written in declaration order, so ideEvento comes before ideContri. A
        /// null section is omitted rather than written as an empty element.
        /// </summary>
        public ReinfEvtReabreEvPerIdeEvento ideEvento { get; set; }
        public ReinfEvtReabreEvPerIdeContri ideContri { get; set; }
        /// <summary>
        /// Written as an attribute on the evtReabreEvPer start tag, not as a child element. A null
        /// value omits the attribute.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v1_05_01")]
    public partial class ReinfEvtReabreEvPerIdeContri
    {
        /// <summary>
        /// A byte with no matching Specified property is always written, as 0 when never set.
        /// Incoming text that is not a whole number from 0 to 255 fails deserialization.
        /// </summary>
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v1_05_01")]
    public partial class ReinfEvtReabreEvPerIdeEvento
    {
        public string perApur { get; set; }
        public uint tpAmb { get; set; }
        public uint procEmi { get; set; }
        public string verProc { get; set; }
    }
}
