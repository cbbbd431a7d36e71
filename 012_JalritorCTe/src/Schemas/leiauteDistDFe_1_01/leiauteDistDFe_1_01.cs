// Layout classes of the official CT-e DistDFe 1.01 request schemas, with only the members the code uses.
namespace Jalritor.CT_e.Schemas.leiauteDistDFe_1_01
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("distDFeInt", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class distDFeInt
    {
        /// <summary>
        /// Never set, this writes the first member Item1 as "1".
        /// </summary>
        public TAmb tpAmb { get; set; }
        /// <summary>
        /// Only codes 11 to 53 exist here; unlike TCOrgaoIBGE of the event layout there is no 90 or
        /// 91, so such an author code can't be written.
        /// </summary>
        public TCodUfIBGE cUFAutor { get; set; }
        /// <summary>
        /// The CNPJ or CPF text; ItemElementName decides the tag and defaults to CNPJ when not set.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// Set by the serializer on reading from the tag actually present.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
        /// <summary>
        /// The tag comes from the runtime type: a distDFeIntDistNSU writes distNSU and a
        /// distDFeIntConsNSU writes consNSU; an object of any other type makes serialization fail,
        /// and null writes neither element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("distNSU", typeof(distDFeIntDistNSU))]
        [System.Xml.Serialization.XmlElementAttribute("consNSU", typeof(distDFeIntConsNSU))]
        public object Item1 { get; set; }
        /// <summary>
        /// Written as an attribute of the root; the enum has only Item100, which is also its
        /// default, so "1.00" always goes out.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public TVerDistDFe versao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class distDFeIntDistNSU
    {
        /// <summary>
        /// A string, so the serializer writes the NSU unparsed and keeps any leading zeros it is
        /// given.
        /// </summary>
        public string ultNSU { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class distDFeIntConsNSU
    {
        /// <summary>
        /// Also written exactly as given, inside consNSU.
        /// </summary>
        public string NSU { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TAmb
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <summary>
    /// Each member writes its two-digit XmlEnum code, e.g. Item43 gives "43".
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TCodUfIBGE
    {
        [System.Xml.Serialization.XmlEnumAttribute("11")]
        Item11,
        [System.Xml.Serialization.XmlEnumAttribute("12")]
        Item12,
        [System.Xml.Serialization.XmlEnumAttribute("13")]
        Item13,
        [System.Xml.Serialization.XmlEnumAttribute("14")]
        Item14,
        [System.Xml.Serialization.XmlEnumAttribute("15")]
        Item15,
        [System.Xml.Serialization.XmlEnumAttribute("16")]
        Item16,
        [System.Xml.Serialization.XmlEnumAttribute("17")]
        Item17,
        [System.Xml.Serialization.XmlEnumAttribute("21")]
        Item21,
        [System.Xml.Serialization.XmlEnumAttribute("22")]
        Item22,
        [System.Xml.Serialization.XmlEnumAttribute("23")]
        Item23,
        [System.Xml.Serialization.XmlEnumAttribute("24")]
        Item24,
        [System.Xml.Serialization.XmlEnumAttribute("25")]
        Item25,
        [System.Xml.Serialization.XmlEnumAttribute("26")]
        Item26,
        [System.Xml.Serialization.XmlEnumAttribute("27")]
        Item27,
        [System.Xml.Serialization.XmlEnumAttribute("28")]
        Item28,
        [System.Xml.Serialization.XmlEnumAttribute("29")]
        Item29,
        [System.Xml.Serialization.XmlEnumAttribute("31")]
        Item31,
        [System.Xml.Serialization.XmlEnumAttribute("32")]
        Item32,
        [System.Xml.Serialization.XmlEnumAttribute("33")]
        Item33,
        [System.Xml.Serialization.XmlEnumAttribute("35")]
        Item35,
        [System.Xml.Serialization.XmlEnumAttribute("41")]
        Item41,
        [System.Xml.Serialization.XmlEnumAttribute("42")]
        Item42,
        [System.Xml.Serialization.XmlEnumAttribute("43")]
        Item43,
        [System.Xml.Serialization.XmlEnumAttribute("50")]
        Item50,
        [System.Xml.Serialization.XmlEnumAttribute("51")]
        Item51,
        [System.Xml.Serialization.XmlEnumAttribute("52")]
        Item52,
        [System.Xml.Serialization.XmlEnumAttribute("53")]
        Item53,
    }

    /// <summary>
    /// With a single member, no other version value can be produced or read.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TVerDistDFe
    {
        [System.Xml.Serialization.XmlEnumAttribute("1.00")]
        Item100,
    }

    /// <summary>
    /// Kept out of generated schemas; it only picks the tag for distDFeInt.Item.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        CNPJ,
        CPF,
    }
}
