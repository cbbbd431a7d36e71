// Layout classes of the official CT-e OS road modal schemas, with only the members the code uses.
namespace Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("rodoOS", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class rodoOS
    {
        /// <summary>
        /// Holds either TAF or NroRegEstadual text under the tag named by ItemElementName; left
        /// unset, that identifier is its first member TAF.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("TAF", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("NroRegEstadual", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
        /// <summary>
        /// veic and infFretamento each write nothing when null, so a document without them reads
        /// back with both null.
        /// </summary>
        public rodoOSVeic veic { get; set; }
        public rodoOSInfFretamento infFretamento { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class rodoOSVeic
    {
        public string placa { get; set; }
        public string RENAVAM { get; set; }
        public rodoOSVeicProp prop { get; set; }
        /// <summary>
        /// TUf members have no XmlEnum attribute, so the member name is the text, e.g. SP writes
        /// "SP"; unlike the UF enums of the cteProc layouts, this one also has EX.
        /// </summary>
        public TUf UF { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class rodoOSVeicProp
    {
        /// <summary>
        /// The owner's CNPJ or CPF; its identifier is ItemChoiceType1, separate from the rodoOS
        /// choice, because each choice field needs its own identifier type.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType1 ItemElementName { get; set; }
        /// <summary>
        /// A second, independent choice in the same class, paired with Item1ElementName, so the
        /// owner's document and the TAF or NroRegEstadual value are set separately.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("TAF", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("NroRegEstadual", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item1ElementName")]
        public string Item1 { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public Item1ChoiceType Item1ElementName { get; set; }
        public string xNome { get; set; }
        public string IE { get; set; }
        public TUf UF { get; set; }
        /// <summary>
        /// Written as "0", "1" or "2" through the XmlEnum strings; never set, it writes Item0 as
        /// "0".
        /// </summary>
        public rodoOSVeicPropTpProp tpProp { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class rodoOSInfFretamento
    {
        /// <summary>
        /// Never set, this writes Item1 as "1"; dhViagem is a string and goes out exactly as given.
        /// </summary>
        public rodoOSInfFretamentoTpFretamento tpFretamento { get; set; }
        public string dhViagem { get; set; }
    }

    /// <summary>
    /// The 27 two-letter codes plus EX; the text is each member's own name.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TUf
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
        EX,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum rodoOSVeicPropTpProp
    {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum rodoOSInfFretamentoTpFretamento
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <summary>
    /// Out of generated schemas; it only names rodoOS.Item's element, defaulting to TAF.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        TAF,
        NroRegEstadual,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemChoiceType1
    {
        CNPJ,
        CPF,
    }

    /// <summary>
    /// Identifier for rodoOSVeicProp.Item1 only; it lists the same two tags as ItemChoiceType but
    /// is a distinct type.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum Item1ChoiceType
    {
        TAF,
        NroRegEstadual,
    }
}
