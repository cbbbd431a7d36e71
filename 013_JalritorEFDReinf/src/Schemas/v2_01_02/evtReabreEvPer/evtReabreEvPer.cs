// Layout classes of the official EFD-Reinf evtReabreEvPer schema (v2_01_02), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.evtReabreEvPer
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Serialized as the evtReabreEvPer child element of the Reinf root, in the namespace of
        /// the type; a null value writes no element at all.
        /// </summary>
        public ReinfEvtReabreEvPer evtReabreEvPer { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v2_01_02")]
    public partial class ReinfEvtReabreEvPer
    {
        public ReinfEvtReabreEvPerIdeEvento ideEvento { get; set; }
        public ReinfEvtReabreEvPerIdeContri ideContri { get; set; }
        /// <summary>
        /// Written as an attribute on the evtReabreEvPer start tag, even though it is declared
        /// after the elements. AssinarXML reads this id attribute to build its '#'+id signature
        /// reference, so it has to be set before the event is signed.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v2_01_02")]
    public partial class ReinfEvtReabreEvPerIdeContri
    {
        /// <summary>
        /// byte ranges from 0 to 255: a larger value makes deserialization fail, and a missing
        /// element leaves 0.
        /// </summary>
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v2_01_02")]
    public partial class ReinfEvtReabreEvPerIdeEvento
    {
        public string perApur { get; set; }
        public byte tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
    }
}
