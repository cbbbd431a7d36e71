// Layout classes of the official MDF-e 3.00 schemas, with only the members the code uses.
namespace Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    [System.Xml.Serialization.XmlRootAttribute("rodo", Namespace="http://www.portalfiscal.inf.br/mdfe", IsNullable=false)]
    public partial class rodo
    {
        /// <summary>
        /// The XmlRoot attribute lets rodo be serialized as a standalone rodo element, for example
        /// to produce an XmlElement. infANTT is omitted when null.
        /// </summary>
        public rodoInfANTT infANTT { get; set; }
        public rodoVeicTracao veicTracao { get; set; }
        /// <summary>
        /// Each trailer becomes a sibling veicReboque element after veicTracao, with no wrapper. A
        /// null array writes none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("veicReboque")]
        public rodoVeicReboque[] veicReboque { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class rodoInfANTT
    {
        public string RNTRC { get; set; }
        /// <summary>
        /// infCIOT and infContratante are repeated sibling elements under infANTT. Either may be
        /// null.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infCIOT")]
        public rodoInfANTTInfCIOT[] infCIOT { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("infContratante")]
        public rodoInfANTTInfContratante[] infContratante { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class rodoInfANTTInfCIOT
    {
        public string CIOT { get; set; }
        /// <summary>
        /// ItemElementName picks CNPJ or CPF for Item, and defaults to CNPJ.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class rodoInfANTTInfContratante
    {
        /// <summary>
        /// This is a three-way choice: ItemChoiceType2 adds idEstrangeiro. For example,
        /// ItemElementName = idEstrangeiro with Item = "X" writes
        /// &lt;idEstrangeiro&gt;X&lt;/idEstrangeiro&gt;.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("idEstrangeiro", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType2 ItemElementName { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class rodoVeicTracao
    {
        /// <summary>
        /// placa and RENAVAM are copied verbatim. A null RENAVAM omits the element.
        /// </summary>
        public string placa { get; set; }
        public string RENAVAM { get; set; }
        /// <summary>
        /// tara, capKG and capM3 are strings, so the caller's number formatting reaches the XML
        /// unchanged.
        /// </summary>
        public string tara { get; set; }
        public string capKG { get; set; }
        public string capM3 { get; set; }
        /// <summary>
        /// prop is omitted when null. When present, its own UF and tpProp are always written.
        /// </summary>
        public rodoVeicTracaoProp prop { get; set; }
        /// <summary>
        /// Each condutor entry is a separate sibling element inside veicTracao.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("condutor")]
        public rodoVeicTracaoCondutor[] condutor { get; set; }
        /// <summary>
        /// tpRod and tpCar are enums and are always written. If unassigned, they default to "01"
        /// and "00".
        /// </summary>
        public rodoVeicTracaoTpRod tpRod { get; set; }
        public rodoVeicTracaoTpCar tpCar { get; set; }
        /// <summary>
        /// This UF is the road-modal TUf, a different type from the envio TUf. Because their
        /// members are in the same order, an int cast between them works.
        /// </summary>
        public TUf UF { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class rodoVeicTracaoProp
    {
        /// <summary>
        /// The choice pattern here is driven by ItemChoiceType3, and the element name defaults to
        /// CNPJ.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType3 ItemElementName { get; set; }
        /// <summary>
        /// RNTRC, xNome and IE are plain strings, copied verbatim.
        /// </summary>
        public string RNTRC { get; set; }
        public string xNome { get; set; }
        public string IE { get; set; }
        public TUf UF { get; set; }
        public rodoVeicTracaoPropTpProp tpProp { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class rodoVeicTracaoCondutor
    {
        public string xNome { get; set; }
        /// <summary>
        /// CPF is an ordinary element here, not a choice.
        /// </summary>
        public string CPF { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class rodoVeicReboque
    {
        /// <summary>
        /// The trailer layout mirrors veicTracao without condutor or tpRod.
        /// </summary>
        public string placa { get; set; }
        public string RENAVAM { get; set; }
        public string tara { get; set; }
        public string capKG { get; set; }
        public string capM3 { get; set; }
        public rodoVeicReboqueProp prop { get; set; }
        public rodoVeicReboqueTpCar tpCar { get; set; }
        public TUf UF { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class rodoVeicReboqueProp
    {
        /// <summary>
        /// The choice pattern here is driven by ItemChoiceType4, separate from the one used for the
        /// traction unit's owner.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType4 ItemElementName { get; set; }
        public string RNTRC { get; set; }
        public string xNome { get; set; }
        public string IE { get; set; }
        public TUf UF { get; set; }
        public rodoVeicReboquePropTpProp tpProp { get; set; }
    }

    /// <summary>
    /// The written codes are "01" to "06", while the ints run 0 to 5, one below each code.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum rodoVeicTracaoTpRod
    {
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
        [System.Xml.Serialization.XmlEnumAttribute("03")]
        Item03,
        [System.Xml.Serialization.XmlEnumAttribute("04")]
        Item04,
        [System.Xml.Serialization.XmlEnumAttribute("05")]
        Item05,
        [System.Xml.Serialization.XmlEnumAttribute("06")]
        Item06,
    }

    /// <summary>
    /// For this enum the ints happen to equal the numeric codes: (int)Item00 is 0 and (int)Item05
    /// is 5.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum rodoVeicTracaoTpCar
    {
        [System.Xml.Serialization.XmlEnumAttribute("00")]
        Item00,
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
        [System.Xml.Serialization.XmlEnumAttribute("03")]
        Item03,
        [System.Xml.Serialization.XmlEnumAttribute("04")]
        Item04,
        [System.Xml.Serialization.XmlEnumAttribute("05")]
        Item05,
    }

    /// <summary>
    /// This enum has the same values and order as rodoVeicTracaoTpCar but is a distinct type, so
    /// converting between them takes a cast.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum rodoVeicReboqueTpCar
    {
        [System.Xml.Serialization.XmlEnumAttribute("00")]
        Item00,
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
        [System.Xml.Serialization.XmlEnumAttribute("03")]
        Item03,
        [System.Xml.Serialization.XmlEnumAttribute("04")]
        Item04,
        [System.Xml.Serialization.XmlEnumAttribute("05")]
        Item05,
    }

    /// <summary>
    /// The codes "0" to "2" equal the ints 0 to 2.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum rodoVeicTracaoPropTpProp
    {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <summary>
    /// This is a separate type from the traction owner's tpProp, with identical values and order.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum rodoVeicReboquePropTpProp
    {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <summary>
    /// Members are written by name. The order matches the envio TUf exactly, all 28 members ending
    /// with EX.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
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

    /// <summary>
    /// Member names must match the XmlElement names on infCIOT.Item. IncludeInSchema = false keeps
    /// this enum out of exported schemas.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        CNPJ,
        CPF,
    }

    /// <summary>
    /// The three names match the XmlElement attributes on infContratante.Item, including
    /// idEstrangeiro.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe", IncludeInSchema = false)]
    public enum ItemChoiceType2
    {
        CNPJ,
        CPF,
        idEstrangeiro,
    }

    /// <summary>
    /// This enum is bound only to the traction owner's Item.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe", IncludeInSchema = false)]
    public enum ItemChoiceType3
    {
        CNPJ,
        CPF,
    }

    /// <summary>
    /// This enum is bound only to the trailer owner's Item.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe", IncludeInSchema = false)]
    public enum ItemChoiceType4
    {
        CNPJ,
        CPF,
    }
}
