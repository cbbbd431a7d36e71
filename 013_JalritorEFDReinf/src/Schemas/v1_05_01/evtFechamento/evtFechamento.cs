// Layout classes of the official EFD-Reinf evtFechamento schema (v1_05_01), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v1_05_01.evtFechamento
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// The only root child. Element names and the evtFechamento namespace come from these
        /// classes, and a null value leaves &lt;Reinf&gt; empty.
        /// </summary>
        public ReinfEvtFechaEvPer evtFechaEvPer { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public partial class ReinfEvtFechaEvPer
    {
        /// <summary>
        /// Children are written in declaration order: ideEvento, ideContri, ideRespInf, infoFech.
        /// id is an attribute, so its position after them does not change the element order.
        /// </summary>
        public ReinfEvtFechaEvPerIdeEvento ideEvento { get; set; }
        public ReinfEvtFechaEvPerIdeContri ideContri { get; set; }
        public ReinfEvtFechaEvPerIdeRespInf ideRespInf { get; set; }
        public ReinfEvtFechaEvPerInfoFech infoFech { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public partial class ReinfEvtFechaEvPerIdeContri
    {
        /// <summary>
        /// tpInsc is always written, as 0 when unset; nrInsc is omitted when null.
        /// </summary>
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public partial class ReinfEvtFechaEvPerIdeEvento
    {
        /// <summary>
        /// perApur is free text, and the serializer does not check its format.
        /// </summary>
        public string perApur { get; set; }
        public uint tpAmb { get; set; }
        /// <summary>
        /// procEmi is a uint in this schema, unlike the byte used in the other event classes here,
        /// so reading accepts values above 255.
        /// </summary>
        public uint procEmi { get; set; }
        public string verProc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public partial class ReinfEvtFechaEvPerIdeRespInf
    {
        /// <summary>
        /// The ideRespInf strings are each omitted when null, so any of them can be left unset
        /// without writing an empty element.
        /// </summary>
        public string nmResp { get; set; }
        public string cpfResp { get; set; }
        public string telefone { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public partial class ReinfEvtFechaEvPerInfoFech
    {
        /// <summary>
        /// The seven flags are enum-typed value properties, so all of them are always written. S is
        /// each enum's first member and its default, so an unset flag serializes as S. For example,
        /// a new infoFech with only evtServTm set to N still writes S for the other six.
        /// </summary>
        public ReinfEvtFechaEvPerInfoFechEvtServTm evtServTm { get; set; }
        public ReinfEvtFechaEvPerInfoFechEvtServPr evtServPr { get; set; }
        public ReinfEvtFechaEvPerInfoFechEvtAssDespRec evtAssDespRec { get; set; }
        public ReinfEvtFechaEvPerInfoFechEvtAssDespRep evtAssDespRep { get; set; }
        public ReinfEvtFechaEvPerInfoFechEvtComProd evtComProd { get; set; }
        public ReinfEvtFechaEvPerInfoFechEvtCPRB evtCPRB { get; set; }
        public ReinfEvtFechaEvPerInfoFechEvtAquis evtAquis { get; set; }
        /// <summary>
        /// evtPgtos and compSemMovto are strings rather than S/N enums, so they accept any text and
        /// are left out when null.
        /// </summary>
        public string evtPgtos { get; set; }
        public string compSemMovto { get; set; }
    }

    /// <summary>
    /// XmlSerializer writes each enum by member name, so values appear as the text S or N. When
    /// reading, any other text makes Deserialize throw.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public enum ReinfEvtFechaEvPerInfoFechEvtServTm
    {
        S,
        N
    }

    /// <summary>
    /// This has the same S/N layout as the evtServTm enum. It is declared as a separate anonymous
    /// type, so each flag element maps to its own type; the same holds for the enums below.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public enum ReinfEvtFechaEvPerInfoFechEvtServPr
    {
        S,
        N
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public enum ReinfEvtFechaEvPerInfoFechEvtAssDespRec
    {
        S,
        N
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public enum ReinfEvtFechaEvPerInfoFechEvtAssDespRep
    {
        S,
        N
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public enum ReinfEvtFechaEvPerInfoFechEvtComProd
    {
        S,
        N
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public enum ReinfEvtFechaEvPerInfoFechEvtCPRB
    {
        S,
        N
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v1_05_01")]
    public enum ReinfEvtFechaEvPerInfoFechEvtAquis
    {
        S,
        N
    }
}
