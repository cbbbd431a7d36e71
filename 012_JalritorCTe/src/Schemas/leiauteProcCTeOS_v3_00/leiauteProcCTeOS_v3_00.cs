// Layout classes of the official CT-e OS distribution (cteOSProc) schemas, with only the members the code uses.
namespace Jalritor.CT_e.Schemas.leiauteProcCTeOS_v3_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("cteOSProc", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class cteOSProc
    {
        /// <summary>
        /// Reading a cteOSProc fills only these members; the serializer skips elements with no
        /// matching property instead of failing, so full documents read fine.
        /// </summary>
        public TCTeOS CTeOS { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOS
    {
        public TCTeOSInfCte infCte { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCte
    {
        /// <summary>
        /// Any of ide, emit, toma or vPrest absent from the document stays null.
        /// </summary>
        public TCTeOSInfCteIde ide { get; set; }
        public TCTeOSInfCteEmit emit { get; set; }
        public TCTeOSInfCteToma toma { get; set; }
        public TCTeOSInfCteVPrest vPrest { get; set; }
        /// <summary>
        /// The infCte Id read as a plain string attribute, without the ID data type used in the
        /// event layout.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteIde
    {
        public string nCT { get; set; }
        /// <summary>
        /// nCT and dhEmi stay as the document's text; nothing here parses them into numbers or
        /// dates.
        /// </summary>
        public string dhEmi { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteEmit
    {
        public string CNPJ { get; set; }
        public string xNome { get; set; }
        public TEndeEmi enderEmit { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TEndeEmi
    {
        /// <summary>
        /// The member name is the text, e.g. "RJ" reads as RJ; EX is absent, so a document with
        /// "EX" makes deserialization throw InvalidOperationException.
        /// </summary>
        public TUF_sem_EX UF { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteToma
    {
        /// <summary>
        /// The taker's CNPJ or CPF; on reading, ItemElementName is set to the tag found, so check
        /// it before treating Item as one or the other.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteVPrest
    {
        /// <summary>
        /// Kept as text, so the decimal point in the document isn't subject to the current
        /// culture's number format.
        /// </summary>
        public string vTPrest { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TUF_sem_EX
    {
        AC,
        AL,
        AM,
        AP,
        BA,
        CE,
        DF,
        ES,
        GO,
        MA,
        MG,
        MS,
        MT,
        PA,
        PB,
        PE,
        PI,
        PR,
        RJ,
        RN,
        RO,
        RR,
        RS,
        SC,
        SE,
        SP,
        TO,
    }

    /// <summary>
    /// Identifier for the taker's choice only; its first member CNPJ is the value before anything
    /// is read.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        CNPJ,
        CPF,
    }
}
