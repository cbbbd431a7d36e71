// Layout classes of the official EFD-Reinf evtExclusao schema (v2_01_02), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.evtExclusao
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtExclusao/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtExclusao/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// The XmlRoot attribute above sets the root element name and namespace, so each property
        /// here becomes a child element of Reinf in that namespace. Children are written in
        /// declaration order, and a property left null is not written at all.
        /// </summary>
        public ReinfEvtExclusao evtExclusao { get; set; }
        /// <summary>
        /// Both members of this block are plain strings, so the serializer writes the caller's text
        /// into each element without any check or reformatting.
        /// </summary>
        public ReinfEvtRet evtRet { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtExclusao/v2_01_02")]
    public partial class ReinfEvtExclusao
    {
        /// <summary>
        /// Written as an attribute on the evtExclusao element instead of as a child element. When
        /// id is null, the attribute is not written.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
        public ReinfEvtExclusaoIdeContri ideContri { get; set; }
        public ReinfEvtExclusaoIdeEvento ideEvento { get; set; }
        public ReinfEvtExclusaoInfoExclusao infoExclusao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtExclusao/v2_01_02")]
    public partial class ReinfEvtExclusaoIdeContri
    {
        /// <summary>
        /// A byte with no paired Specified flag is always written, so an unset value appears as 0.
        /// Incoming text above 255 makes deserialization fail.
        /// </summary>
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtExclusao/v2_01_02")]
    public partial class ReinfEvtExclusaoIdeEvento
    {
        /// <summary>
        /// Declared as uint, so any value from 0 to 4294967295 is accepted on read. The value is
        /// always written, and it shows as 0 when unset.
        /// </summary>
        public uint tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtExclusao/v2_01_02")]
    public partial class ReinfEvtExclusaoInfoExclusao
    {
        /// <summary>
        /// The serializer copies each string into its element exactly as set and never checks its
        /// format. Any string left null is not written.
        /// </summary>
        public string tpEvento { get; set; }
        public string nrRecEvt { get; set; }
        public string perApur { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtExclusao/v2_01_02")]
    public partial class ReinfEvtRet
    {
        public string ideRecRetorno { get; set; }
        public string infoRecEv { get; set; }
    }
}
