// Layout classes of the official MDF-e 3.00 schemas, with only the members the code uses.
namespace Jalritor.MDF_e.Schemas.leiauteEnvioMDFe_v3_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    [System.Xml.Serialization.XmlRootAttribute("enviMDFe", Namespace="http://www.portalfiscal.inf.br/mdfe", IsNullable=false)]
    public partial class TEnviMDFe
    {
        /// <summary>
        /// The serializer copies idLote verbatim as element text. A null value drops the idLote
        /// element from the output.
        /// </summary>
        public string idLote { get; set; }
        /// <summary>
        /// This is the single manifest carried inside enviMDFe. A null reference leaves the batch
        /// with no MDFe child at all.
        /// </summary>
        public TMDFe MDFe { get; set; }
        /// <summary>
        /// This attribute is written on the enviMDFe root element, not as a child element. A null
        /// value omits the attribute.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    [System.Xml.Serialization.XmlRootAttribute("MDFe", Namespace="http://www.portalfiscal.inf.br/mdfe", IsNullable=false)]
    public partial class TMDFe
    {
        /// <summary>
        /// infMDFe holds the whole manifest content. Any reference-typed child left null anywhere
        /// below it is simply not written.
        /// </summary>
        public TMDFeInfMDFe infMDFe { get; set; }
        /// <summary>
        /// infMDFeSupl is a sibling of infMDFe, not a child. When it is null, only infMDFe appears
        /// inside MDFe.
        /// </summary>
        public TMDFeInfMDFeSupl infMDFeSupl { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFe
    {
        public TMDFeInfMDFeIde ide { get; set; }
        public TMDFeInfMDFeEmit emit { get; set; }
        /// <summary>
        /// infModal does not expose the modal fields. It carries one free-form element in its Any
        /// property plus the versaoModal attribute.
        /// </summary>
        public TMDFeInfMDFeInfModal infModal { get; set; }
        /// <summary>
        /// XmlArrayItem makes infDoc a wrapper element with one infMunDescarga child per array
        /// entry. For example, an array of two produces &lt;infDoc&gt; with two
        /// &lt;infMunDescarga&gt; children. A null array writes no infDoc, while an empty array
        /// writes an empty infDoc element.
        /// </summary>
        [System.Xml.Serialization.XmlArrayItemAttribute("infMunDescarga", IsNullable=false)]
        public TMDFeInfMDFeInfMunDescarga[] infDoc { get; set; }
        /// <summary>
        /// With XmlElement on an array there is no wrapper. Each entry becomes its own seg element
        /// directly under infMDFe, and a null or empty array writes none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("seg")]
        public TMDFeInfMDFeSeg[] seg { get; set; }
        public TMDFeInfMDFeProdPred prodPred { get; set; }
        public TMDFeInfMDFeTot tot { get; set; }
        public TMDFeInfMDFeInfAdic infAdic { get; set; }
        /// <summary>
        /// infRespTec reuses the TRespTec type declared further down, so its element name comes
        /// from this property, not from the class.
        /// </summary>
        public TRespTec infRespTec { get; set; }
        /// <summary>
        /// versao is written as an attribute of infMDFe, separate from the versao attribute on
        /// enviMDFe. Each must be set on its own.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
        /// <summary>
        /// DataType ID types the attribute as xs:ID, so a valid value is an NCName that is unique
        /// within the document.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="ID")]
        public string Id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeIde
    {
        /// <summary>
        /// cUF is an enum, a value type, so it is always written. If never assigned it holds its
        /// first member, Item11, and is written as "11".
        /// </summary>
        public TCodUfIBGE cUF { get; set; }
        public TAmb tpAmb { get; set; }
        public TEmit tpEmit { get; set; }
        public TTransp tpTransp { get; set; }
        /// <summary>
        /// The serializer reads a bool named after a property plus "Specified" to decide whether to
        /// write that property. It defaults to false, so tpTransp stays out of the XML until this
        /// is set true. XmlIgnore keeps the flag itself out of the output.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool tpTranspSpecified { get; set; }
        /// <summary>
        /// TModMD has a single member, so mod is always written as "58".
        /// </summary>
        public TModMD mod { get; set; }
        /// <summary>
        /// serie, nMDF, cMDF and cDV are strings, so any leading zeros the caller supplies reach
        /// the XML unchanged.
        /// </summary>
        public string serie { get; set; }
        public string nMDF { get; set; }
        public string cMDF { get; set; }
        public string cDV { get; set; }
        public TModalMD modal { get; set; }
        /// <summary>
        /// dhEmi is a plain string, so the serializer applies no date formatting. The caller must
        /// build the exact text to be written.
        /// </summary>
        public string dhEmi { get; set; }
        public TMDFeInfMDFeIdeTpEmis tpEmis { get; set; }
        public TMDFeInfMDFeIdeProcEmi procEmi { get; set; }
        public string verProc { get; set; }
        /// <summary>
        /// UFIni and UFFim use TUf, whose members have no XmlEnum attribute. Their names, for
        /// example SP, are written as they stand.
        /// </summary>
        public TUf UFIni { get; set; }
        public TUf UFFim { get; set; }
        /// <summary>
        /// Each infMunCarrega entry becomes a sibling element directly under ide, with no wrapper.
        /// The same holds for infPercurso below.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infMunCarrega")]
        public TMDFeInfMDFeIdeInfMunCarrega[] infMunCarrega { get; set; }
        /// <summary>
        /// Each infPercurso entry wraps exactly one UFPer value. A null array writes no infPercurso
        /// elements.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infPercurso")]
        public TMDFeInfMDFeIdeInfPercurso[] infPercurso { get; set; }
        /// <summary>
        /// Like dhEmi, dhIniViagem is copied verbatim, and a null value omits the element.
        /// </summary>
        public string dhIniViagem { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeIdeInfMunCarrega
    {
        public string cMunCarrega { get; set; }
        public string xMunCarrega { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeIdeInfPercurso
    {
        /// <summary>
        /// UFPer is an enum and so is always written inside its infPercurso. It defaults to AC when
        /// unassigned.
        /// </summary>
        public TUf UFPer { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeEmit
    {
        /// <summary>
        /// Item holds only the text. ItemElementName chooses whether it is written as &lt;CNPJ&gt;
        /// or &lt;CPF&gt;. For example, Item = "X" with ItemElementName = ItemChoiceType.CPF writes
        /// &lt;CPF&gt;X&lt;/CPF&gt;. If ItemElementName is never set it stays CNPJ.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// XmlIgnore keeps the choice selector out of the XML. It serves only to pick the element
        /// name for Item.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
        public string IE { get; set; }
        public string xNome { get; set; }
        public string xFant { get; set; }
        /// <summary>
        /// enderEmit is a TEndeEmi. Its string fields left null are omitted, while UF, an enum, is
        /// always written.
        /// </summary>
        public TEndeEmi enderEmit { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TEndeEmi
    {
        /// <summary>
        /// These address strings are copied verbatim. Optional ones such as xCpl, fone and email
        /// drop out when null.
        /// </summary>
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xCpl { get; set; }
        public string xBairro { get; set; }
        public string cMun { get; set; }
        public string xMun { get; set; }
        public string CEP { get; set; }
        public TUf UF { get; set; }
        public string fone { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeInfModal
    {
        /// <summary>
        /// XmlAnyElement writes whatever single XmlElement is stored here, as it is, inside
        /// infModal, without checking its content. One way to fill it is to serialize a rodo object
        /// from the road-modal layout into an XmlElement.
        /// </summary>
        [System.Xml.Serialization.XmlAnyElementAttribute()]
        public System.Xml.XmlElement Any { get; set; }
        /// <summary>
        /// versaoModal is an attribute of infModal and is independent of the versao attributes
        /// above.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versaoModal { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeInfMunDescarga
    {
        public string cMunDescarga { get; set; }
        public string xMunDescarga { get; set; }
        /// <summary>
        /// infCTe and infNFe entries are written as repeated sibling elements under their
        /// infMunDescarga, with no wrapper. Either array may be null.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infCTe")]
        public TMDFeInfMDFeInfMunDescargaInfCTe[] infCTe { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("infNFe")]
        public TMDFeInfMDFeInfMunDescargaInfNFe[] infNFe { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeInfMunDescargaInfCTe
    {
        public string chCTe { get; set; }
        /// <summary>
        /// SegCodBarra is optional here and in the NF-e entry below, and is omitted when null.
        /// </summary>
        public string SegCodBarra { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeInfMunDescargaInfNFe
    {
        public string chNFe { get; set; }
        public string SegCodBarra { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeSeg
    {
        public TMDFeInfMDFeSegInfResp infResp { get; set; }
        public TMDFeInfMDFeSegInfSeg infSeg { get; set; }
        public string nApol { get; set; }
        /// <summary>
        /// Each string in nAver becomes its own nAver element. For example, {"A","B"} writes two
        /// nAver siblings.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("nAver")]
        public string[] nAver { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeSegInfResp
    {
        /// <summary>
        /// respSeg is an enum and is always written. It defaults to Item1, written as "1".
        /// </summary>
        public TMDFeInfMDFeSegInfRespRespSeg respSeg { get; set; }
        /// <summary>
        /// This is the same choice pattern as emit.Item, but driven by the separate ItemChoiceType1
        /// enum.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType1 ItemElementName { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeSegInfSeg
    {
        public string xSeg { get; set; }
        /// <summary>
        /// CNPJ here is an ordinary element, not a choice. It is always named CNPJ when non-null.
        /// </summary>
        public string CNPJ { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeProdPred
    {
        /// <summary>
        /// tpCarga is always written and defaults to Item01, written as "01".
        /// </summary>
        public TMDFeInfMDFeProdPredTpCarga tpCarga { get; set; }
        public string xProd { get; set; }
        public string cEAN { get; set; }
        public string NCM { get; set; }
        public TMDFeInfMDFeProdPredInfLotacao infLotacao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeProdPredInfLotacao
    {
        public TMDFeInfMDFeProdPredInfLotacaoInfLocalCarrega infLocalCarrega { get; set; }
        public TMDFeInfMDFeProdPredInfLotacaoInfLocalDescarrega infLocalDescarrega { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeProdPredInfLotacaoInfLocalCarrega
    {
        /// <summary>
        /// Items and ItemsElementName are parallel arrays. The element name for Items[i] is
        /// ItemsElementName[i], so both must have the same length and order. For example, Items
        /// {"-23.5","-46.6"} with {latitude, longitude} writes
        /// &lt;latitude&gt;-23.5&lt;/latitude&gt;&lt;longitude&gt;-46.6&lt;/longitude&gt;.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CEP", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("latitude", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("longitude", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        /// <summary>
        /// XmlIgnore keeps this selector array out of the XML. It only names the entries of Items.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType[] ItemsElementName { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeProdPredInfLotacaoInfLocalDescarrega
    {
        /// <summary>
        /// This repeats the parallel-array choice of infLocalCarrega, but uses the distinct
        /// ItemsChoiceType1 enum for its selector.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CEP", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("latitude", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("longitude", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType1[] ItemsElementName { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeTot
    {
        /// <summary>
        /// The totals are strings, so counts and amounts are written exactly as given. For example,
        /// vCarga "1500.00" appears unchanged, and the caller owns the decimal format.
        /// </summary>
        public string qCTe { get; set; }
        public string qNFe { get; set; }
        public string vCarga { get; set; }
        /// <summary>
        /// cUnid is always written and defaults to "01".
        /// </summary>
        public TMDFeInfMDFeTotCUnid cUnid { get; set; }
        public string qCarga { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeInfAdic
    {
        public string infAdFisco { get; set; }
        public string infCpl { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TRespTec
    {
        public string CNPJ { get; set; }
        public string xContato { get; set; }
        public string email { get; set; }
        public string fone { get; set; }
        public string idCSRT { get; set; }
        /// <summary>
        /// The byte array is written as base64 text. Three bytes, for example, become four base64
        /// characters.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")]
        public byte[] hashCSRT { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public partial class TMDFeInfMDFeSupl
    {
        /// <summary>
        /// qrCodMDFe is copied verbatim as element text.
        /// </summary>
        public string qrCodMDFe { get; set; }
    }

    /// <summary>
    /// XmlEnum maps each member to its digit string. The underlying int is the member's position,
    /// not the code: (int)Item11 is 0 and (int)Item12 is 1. So casting an int to this enum does not
    /// give the code.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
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
    /// This TAmb is a separate type from the TAmb in the event layout, even though the members are
    /// identical. Moving a value between the two needs a cast.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TAmb
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TEmit
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <summary>
    /// TTransp is written only when tpTranspSpecified is true.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TTransp
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <summary>
    /// With one member, mod can never hold anything but "58" in valid output.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TModMD
    {
        [System.Xml.Serialization.XmlEnumAttribute("58")]
        Item58,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TModalMD
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
    }

    /// <summary>
    /// The written values are "1" and "2", while the ints are 0 and 1.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TMDFeInfMDFeIdeTpEmis
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <summary>
    /// The codes jump from "0" to "3", but the ints are 0 and 1. As a result, (int)Item3 is 1, not
    /// 3.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TMDFeInfMDFeIdeProcEmi
    {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <summary>
    /// There is no XmlEnum, so member names are the XML values. The order matches the road-modal
    /// TUf member for member, so an int cast between the two keeps the same state.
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

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TMDFeInfMDFeSegInfRespRespSeg
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <summary>
    /// The values carry leading zeros, "01" to "11". (int)Item01 is 0, so ints and codes differ by
    /// one.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TMDFeInfMDFeProdPredTpCarga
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
        [System.Xml.Serialization.XmlEnumAttribute("07")]
        Item07,
        [System.Xml.Serialization.XmlEnumAttribute("08")]
        Item08,
        [System.Xml.Serialization.XmlEnumAttribute("09")]
        Item09,
        [System.Xml.Serialization.XmlEnumAttribute("10")]
        Item10,
        [System.Xml.Serialization.XmlEnumAttribute("11")]
        Item11,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum TMDFeInfMDFeTotCUnid
    {
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
    }

    /// <summary>
    /// IncludeInSchema = false keeps this enum out of exported schemas. Its member names must match
    /// the names in the XmlElement attributes of emit.Item.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        CNPJ,
        CPF,
    }

    /// <summary>
    /// This enum has the same members as ItemChoiceType but is a distinct type, bound only to
    /// infResp.Item.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe", IncludeInSchema = false)]
    public enum ItemChoiceType1
    {
        CNPJ,
        CPF,
    }

    /// <summary>
    /// The members match the three XmlElement names on infLocalCarrega.Items, including their case.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe", IncludeInSchema = false)]
    public enum ItemsChoiceType
    {
        CEP,
        latitude,
        longitude,
    }

    /// <summary>
    /// This is a distinct type for infLocalDescarrega, with the same three names.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe", IncludeInSchema = false)]
    public enum ItemsChoiceType1
    {
        CEP,
        latitude,
        longitude,
    }
}
