// Layout classes of the official CT-e 4.00 schema (model 57), with only the members the code uses.
// The groups the CT-e shares with the CT-e OS (issuer, addresses, values, ICMS, authorised parties,
// technical contact, QR code) are the classes of cteOS_v4_00, whose elements carry the same names.
using Jalritor.CT_e.Schemas.CTe_4_00.cteOS_v4_00;

namespace Jalritor.CT_e.Schemas.CTe_4_00.cte_v4_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("CTe", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class TCTe
    {
        /// <summary>
        /// infCte carries the document content and infCTeSupl the supplementary group.
        /// XmlSerializer writes the elements in the order the properties are declared, so moving a
        /// property moves its element in the output. A group left null is not written at all.
        /// </summary>
        public TCTeInfCte infCte { get; set; }
        public TCTeOSInfCTeSupl infCTeSupl { get; set; }
        /// <summary>
        /// versao is written as an attribute of the CTe root element, separate from the versao
        /// attribute that infCte carries itself.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCte
    {
        /// <summary>
        /// The groups here mix CT-e types with CT-e OS types from the imported namespace. Each
        /// element takes its name from the property, so the shared types are written under the
        /// names ide, compl, emit, vPrest and so on.
        /// </summary>
        public TCTeInfCteIde ide { get; set; }
        public TCTeOSInfCteCompl compl { get; set; }
        public TCTeOSInfCteEmit emit { get; set; }
        public TCTeInfCteRem rem { get; set; }
        public TCTeInfCteDest dest { get; set; }
        public TCTeOSInfCteVPrest vPrest { get; set; }
        public TCTeInfCteImp imp { get; set; }
        public TCTeInfCteInfCTeNorm infCTeNorm { get; set; }
        /// <summary>
        /// Each autXML entry is written as a repeated autXML sibling with no wrapper element; a
        /// null array writes none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("autXML")]
        public TCTeOSInfCteAutXML[] autXML { get; set; }
        public TRespTec infRespTec { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
        /// <summary>
        /// Id is an attribute mapped to the XML Schema ID type, so its value has to be a valid
        /// NCName that is unique within the document.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="ID")]
        public string Id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteIde
    {
        /// <summary>
        /// cUF and the UF fields are enums whose XML text comes from their XmlEnum values, not
        /// their member names. Being value types, they hold the enum's default value when never
        /// assigned.
        /// </summary>
        public TCodUfIBGE cUF { get; set; }
        public string cCT { get; set; }
        public string CFOP { get; set; }
        public string natOp { get; set; }
        public TModCT mod { get; set; }
        public string serie { get; set; }
        public string nCT { get; set; }
        /// <summary>
        /// dhEmi is a plain string, so the caller supplies the date-time already in its final text
        /// form and the serializer writes it unchanged.
        /// </summary>
        public string dhEmi { get; set; }
        public PrintTypeCode tpImp { get; set; }
        public TCTeOSInfCteIdeTpEmis tpEmis { get; set; }
        /// <summary>
        /// cDV and cCT are strings too, so these classes neither compute nor check the check digit
        /// or the numeric code; both are written as assigned.
        /// </summary>
        public string cDV { get; set; }
        public OsEnvironmentType tpAmb { get; set; }
        public PurposeCode tpCTe { get; set; }
        public TProcEmi procEmi { get; set; }
        public string verProc { get; set; }
        public string cMunEnv { get; set; }
        public string xMunEnv { get; set; }
        public TUf UFEnv { get; set; }
        /// <summary>
        /// modal reuses the CT-e OS transport modal enum, so only the values that enum defines can
        /// be written here.
        /// </summary>
        public TModTranspOS modal { get; set; }
        public TCTeInfCteIdeTpServ tpServ { get; set; }
        public string cMunIni { get; set; }
        public string xMunIni { get; set; }
        public TUf UFIni { get; set; }
        public string cMunFim { get; set; }
        public string xMunFim { get; set; }
        public TUf UFFim { get; set; }
        public TCTeInfCteIdeRetira retira { get; set; }
        public TCTeOSInfCteIdeIndIEToma indIEToma { get; set; }
        /// <summary>toma3 (the sender, shipper, receiver or recipient) or toma4 (another party).</summary>
        [System.Xml.Serialization.XmlElementAttribute("toma3", typeof(TCTeInfCteIdeToma3))]
        [System.Xml.Serialization.XmlElementAttribute("toma4", typeof(TCTeInfCteIdeToma4))]
        public object Item { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteIdeToma3
    {
        /// <summary>
        /// toma3 carries only this enum code, whereas toma4 carries a full party record with
        /// identification, name and address.
        /// </summary>
        public TCTeInfCteIdeToma3Toma toma { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteIdeToma4
    {
        /// <summary>
        /// This enum has a single member, so its default value already writes "4" and the property
        /// needs no assignment.
        /// </summary>
        public TCTeInfCteIdeToma4Toma toma { get; set; }
        /// <summary>
        /// The element name, CNPJ or CPF, comes from ItemElementName and not from the string's
        /// content. On deserialization the serializer sets ItemElementName from the element it
        /// reads.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// XmlIgnore keeps this selector out of the XML. Left unassigned, it stays CNPJ, the first
        /// ItemChoiceType member, so a CPF number would then be written under a CNPJ element.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
        public string IE { get; set; }
        public string xNome { get; set; }
        public string xFant { get; set; }
        public string fone { get; set; }
        /// <summary>
        /// enderToma uses the address type shared with the CT-e OS; only the element name differs
        /// from enderReme in rem and enderDest in dest.
        /// </summary>
        public TEndereco enderToma { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteRem
    {
        /// <summary>
        /// This is the same CNPJ/CPF choice as in toma4: set ItemElementName together with Item,
        /// because the string alone does not decide which element name is written.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
        public string IE { get; set; }
        public string xNome { get; set; }
        public string xFant { get; set; }
        public string fone { get; set; }
        public TEndereco enderReme { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteDest
    {
        /// <summary>
        /// dest follows the same CNPJ/CPF choice as rem but has no xFant element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
        public string IE { get; set; }
        public string xNome { get; set; }
        public string fone { get; set; }
        public TEndereco enderDest { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteImp
    {
        /// <summary>
        /// ICMS reuses the CT-e OS tax type. vTotTrib is a string, so its decimal formatting
        /// reaches the XML exactly as the caller built it.
        /// </summary>
        public TImpOS ICMS { get; set; }
        public string vTotTrib { get; set; }
        public string infAdFisco { get; set; }
        /// <summary>
        /// ICMSUFFim is omitted from the output when null.
        /// </summary>
        public TCTeOSInfCteImpICMSUFFim ICMSUFFim { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteInfCTeNorm
    {
        /// <summary>
        /// infCarga, infDoc and infModal are written in this order inside infCTeNorm, and any that
        /// is null is skipped.
        /// </summary>
        public TCTeInfCteInfCTeNormInfCarga infCarga { get; set; }
        public TCTeInfCteInfCTeNormInfDoc infDoc { get; set; }
        public TCTeOSInfCteInfCTeNormInfModal infModal { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteInfCTeNormInfCarga
    {
        /// <summary>
        /// vCarga, like qCarga in infQ, is a string, so amounts reach the XML in whatever decimal
        /// format the caller produced.
        /// </summary>
        public string vCarga { get; set; }
        public string proPred { get; set; }
        public string xOutCat { get; set; }
        /// <summary>
        /// infQ entries are written as repeated infQ siblings without a wrapper, one per array
        /// item, in array order.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infQ")]
        public TCTeInfCteInfCTeNormInfCargaInfQ[] infQ { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteInfCTeNormInfCargaInfQ
    {
        /// <summary>
        /// cUnid is written as its two-digit XmlEnum text, so the leading zero is kept.
        /// </summary>
        public TCTeInfCteInfCTeNormInfCargaInfQCUnid cUnid { get; set; }
        public string tpMed { get; set; }
        public string qCarga { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteInfCTeNormInfDoc
    {
        /// <summary>
        /// Each array item becomes a repeated infNFe element inside infDoc; a null array leaves
        /// infDoc empty.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infNFe")]
        public TCTeInfCteInfCTeNormInfDocInfNFe[] infNFe { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteInfCTeNormInfDocInfNFe
    {
        /// <summary>
        /// chave and PIN are written as given, and PIN is omitted when null.
        /// </summary>
        public string chave { get; set; }
        public string PIN { get; set; }
    }

    /// <summary>The road modal (cteModalRodoviario_v4.00), carried in infModal as Any.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class rodo
    {
        /// <summary>
        /// rodo has its own XmlRoot, so it can be serialized apart from TCTe. With RNTRC null, the
        /// result is an empty rodo element.
        /// </summary>
        public string RNTRC { get; set; }
    }

    /// <summary>
    /// With a single member, mod defaults to Item57 and is written as "57" even when never set.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TModCT
    {
        [System.Xml.Serialization.XmlEnumAttribute("57")]
        Item57,
    }

    /// <summary>
    /// tpServ takes the codes "0" to "4"; an unset value defaults to Item0 and is written as "0".
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TCTeInfCteIdeTpServ
    {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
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
    /// An unset retira defaults to Item0 and is written as "0".
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TCTeInfCteIdeRetira
    {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
    }

    /// <summary>
    /// toma3 codes run from "0" to "3" and toma4's single code is "4", so the two enums never share
    /// a value.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TCTeInfCteIdeToma3Toma
    {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TCTeInfCteIdeToma4Toma
    {
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TCTeInfCteInfCTeNormInfCargaInfQCUnid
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
    /// IncludeInSchema=false keeps this enum out of any schema exported from these classes. It only
    /// tells the serializer which element name to use, and rem, dest and toma4 all share it. CNPJ,
    /// declared first, has value 0 and is therefore the default.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema=false)]
    public enum ItemChoiceType
    {
        CNPJ,
        CPF,
    }
}
