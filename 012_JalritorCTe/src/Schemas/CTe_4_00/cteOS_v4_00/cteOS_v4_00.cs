// Layout classes of the official CT-e OS 4.00 schemas, with only the members the code uses.
namespace Jalritor.CT_e.Schemas.CTe_4_00.cteOS_v4_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("CTeOS", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class TCTeOS
    {
        /// <summary>
        /// Root CTeOS element. infCte holds the document data, and infCTeSupl is a sibling element
        /// beside it, not a child of infCte.
        /// </summary>
        public TCTeOSInfCte infCte { get; set; }
        /// <summary>
        /// May be null, in which case no infCTeSupl element is written under the root.
        /// </summary>
        public TCTeOSInfCTeSupl infCTeSupl { get; set; }
        /// <summary>
        /// Serialized as an attribute on the CTeOS root; a null value leaves the attribute out.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCte
    {
        /// <summary>
        /// Each property without an attribute becomes a child element named after the property.
        /// XmlSerializer writes these in declaration order in practice, so keep that order when
        /// editing.
        /// </summary>
        public TCTeOSInfCteIde ide { get; set; }
        public TCTeOSInfCteCompl compl { get; set; }
        public TCTeOSInfCteEmit emit { get; set; }
        public TCTeOSInfCteToma toma { get; set; }
        public TCTeOSInfCteVPrest vPrest { get; set; }
        public TCTeOSInfCteImp imp { get; set; }
        /// <summary>
        /// Every entry must be a TCTeOSInfCteInfCTeNorm, which is written as an infCTeNorm element.
        /// An object of any other type cannot be serialized, and a null or empty array writes
        /// nothing.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infCTeNorm", typeof(TCTeOSInfCteInfCTeNorm))]
        public object[] Items { get; set; }
        /// <summary>
        /// This is a flat array: each entry becomes its own autXML element directly under infCte,
        /// with no wrapping element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("autXML")]
        public TCTeOSInfCteAutXML[] autXML { get; set; }
        /// <summary>
        /// The element name comes from the property, infRespTec, not from the TRespTec type name.
        /// </summary>
        public TRespTec infRespTec { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
        /// <summary>
        /// Declared with DataType ID, which is the xs:ID type. Its values must be NCNames, so a
        /// value that begins with a digit is not a valid ID.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="ID")]
        public string Id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteIde
    {
        /// <summary>
        /// Enum members serialize as their XmlEnum text, so a cUF that is never set is written as
        /// "11".
        /// </summary>
        public TCodUfIBGE cUF { get; set; }
        /// <summary>
        /// Codes and numbers such as cCT, nCT and cDV are strings written exactly as given, so any
        /// leading zeros must already be in the text.
        /// </summary>
        public string cCT { get; set; }
        public string CFOP { get; set; }
        public string natOp { get; set; }
        /// <summary>
        /// TModCTOS has a single member, so mod is written as "67" whether or not it is set.
        /// </summary>
        public TModCTOS mod { get; set; }
        public string serie { get; set; }
        public string nCT { get; set; }
        /// <summary>
        /// This is a string rather than a DateTime, so the text is not reformatted; the caller must
        /// build the exact timestamp text.
        /// </summary>
        public string dhEmi { get; set; }
        public PrintTypeCode tpImp { get; set; }
        /// <summary>
        /// Defaults to Item1 and is written as "1" when unset. The only texts the enum allows are
        /// 1, 5, 7 and 8.
        /// </summary>
        public TCTeOSInfCteIdeTpEmis tpEmis { get; set; }
        public string cDV { get; set; }
        public OsEnvironmentType tpAmb { get; set; }
        /// <summary>
        /// The unset value is Item0, written as "0"; the only other texts are "1" and "3".
        /// </summary>
        public PurposeCode tpCTe { get; set; }
        public TProcEmi procEmi { get; set; }
        public string verProc { get; set; }
        public string cMunEnv { get; set; }
        public string xMunEnv { get; set; }
        /// <summary>
        /// TUf members have no XmlEnum attribute, so the member name itself, such as SP, is the
        /// text written and read.
        /// </summary>
        public TUf UFEnv { get; set; }
        public TModTranspOS modal { get; set; }
        public TCTeOSInfCteIdeTpServ tpServ { get; set; }
        public TCTeOSInfCteIdeIndIEToma indIEToma { get; set; }
        public string cMunIni { get; set; }
        public string xMunIni { get; set; }
        public TUf UFIni { get; set; }
        /// <summary>
        /// Serializer flag: UFIni is written only while this is true, and reading XML that contains
        /// UFIni sets it to true. Setting UFIni to SP without also setting this flag writes no
        /// UFIni element.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool UFIniSpecified { get; set; }
        public string cMunFim { get; set; }
        public string xMunFim { get; set; }
        public TUf UFFim { get; set; }
        /// <summary>
        /// Same pattern for UFFim. Both flags default to false, so both elements are left out
        /// unless the caller sets the flags.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool UFFimSpecified { get; set; }
        /// <summary>
        /// Each entry becomes a separate infPercurso element; a null or empty array writes none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infPercurso")]
        public TCTeOSInfCteIdeInfPercurso[] infPercurso { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteIdeInfPercurso
    {
        public TUf UFPer { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteCompl
    {
        public string xCaracAd { get; set; }
        public string xCaracSer { get; set; }
        public string xEmi { get; set; }
        public string xObs { get; set; }
        /// <summary>
        /// ObsCont and ObsFisco are flat arrays with one element per entry. In each entry, xCampo
        /// is an attribute and xTexto is a child element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("ObsCont")]
        public TCTeOSInfCteComplObsCont[] ObsCont { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("ObsFisco")]
        public TCTeOSInfCteComplObsFisco[] ObsFisco { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteComplObsCont
    {
        public string xTexto { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string xCampo { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteComplObsFisco
    {
        public string xTexto { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string xCampo { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteEmit
    {
        /// <summary>
        /// These are reference types with no Specified flag, so a null string or object simply
        /// drops that element.
        /// </summary>
        public string CNPJ { get; set; }
        public string IE { get; set; }
        public string IEST { get; set; }
        public string xNome { get; set; }
        public string xFant { get; set; }
        public TEndeEmi enderEmit { get; set; }
        /// <summary>
        /// A value type, so CRT is always written; left unset it is "1".
        /// </summary>
        public TaxRegimeCode CRT { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TEndeEmi
    {
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xCpl { get; set; }
        public string xBairro { get; set; }
        public string cMun { get; set; }
        public string xMun { get; set; }
        public string CEP { get; set; }
        /// <summary>
        /// Uses TUF_sem_EX, which has the TUf members except EX, so the emitter address cannot hold
        /// EX while TEndereco.UF can.
        /// </summary>
        public TUF_sem_EX UF { get; set; }
        public string fone { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteToma
    {
        /// <summary>
        /// Choice between CNPJ and CPF: Item holds the text and ItemElementName picks the element
        /// name. ItemElementName defaults to CnpjTaxId, so a CPF stored here without setting
        /// ItemElementName to CPF is written inside a CNPJ element.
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
        /// <summary>
        /// TEndereco, unlike TEndeEmi, has cPais and xPais and a UF typed as TUf.
        /// </summary>
        public TEndereco enderToma { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TEndereco
    {
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xCpl { get; set; }
        public string xBairro { get; set; }
        public string cMun { get; set; }
        public string xMun { get; set; }
        public string CEP { get; set; }
        /// <summary>
        /// Typed as TUf, which includes EX, unlike the emitter address.
        /// </summary>
        public TUf UF { get; set; }
        public string cPais { get; set; }
        public string xPais { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteVPrest
    {
        /// <summary>
        /// Monetary and rate values in this file are strings written verbatim. A value formatted
        /// with a comma decimal separator, such as "10,50", would go out unchanged.
        /// </summary>
        public string vTPrest { get; set; }
        public string vRec { get; set; }
        /// <summary>
        /// One Comp element is written per entry, each holding xNome and vComp.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("Comp")]
        public TCTeOSInfCteVPrestComp[] Comp { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteVPrestComp
    {
        public string xNome { get; set; }
        public string vComp { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteImp
    {
        /// <summary>
        /// Element named ICMS of type TImpOS, whose single Item holds the concrete ICMS group.
        /// </summary>
        public TImpOS ICMS { get; set; }
        public string vTotTrib { get; set; }
        public string infAdFisco { get; set; }
        /// <summary>
        /// These groups are optional: a null ICMSUFFim or infTribFed drops that whole element from
        /// imp.
        /// </summary>
        public TCTeOSInfCteImpICMSUFFim ICMSUFFim { get; set; }
        public TCTeOSInfCteImpInfTribFed infTribFed { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TImpOS
    {
        /// <summary>
        /// The runtime type of Item chooses the element name. Assigning a TImpOSICMS45 writes
        /// ICMS45, and a TImpOSICMSSN writes ICMSSN. Any type other than these five cannot be
        /// serialized, and null omits the group.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("ICMS00", typeof(TImpOSICMS00))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS45", typeof(TImpOSICMS45))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS90", typeof(TImpOSICMS90))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSOutraUF", typeof(TImpOSICMSOutraUF))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSSN", typeof(TImpOSICMSSN))]
        public object Item { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TImpOSICMS00
    {
        /// <summary>
        /// Single-member enum, so CST is always "00" in an ICMS00 group.
        /// </summary>
        public TImpOSICMS00CST CST { get; set; }
        public string vBC { get; set; }
        public string pICMS { get; set; }
        public string vICMS { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TImpOSICMS45
    {
        /// <summary>
        /// An unset CST is Item40, written as "40"; the other allowed texts are "41" and "51".
        /// </summary>
        public TImpOSICMS45CST CST { get; set; }
        /// <summary>
        /// Strings such as vICMSDeson and cBenef are omitted when null, so only the values that are
        /// set appear in the group.
        /// </summary>
        public string vICMSDeson { get; set; }
        public string cBenef { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TImpOSICMS90
    {
        /// <summary>
        /// TImpOSICMS90CST, TImpOSICMSOutraUFCST and TImpOSICMSSNCST each have one member, written
        /// as "90", so these CST values need no assignment.
        /// </summary>
        public TImpOSICMS90CST CST { get; set; }
        public string pRedBC { get; set; }
        public string vBC { get; set; }
        public string pICMS { get; set; }
        public string vICMS { get; set; }
        public string vCred { get; set; }
        public string vICMSDeson { get; set; }
        public string cBenef { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TImpOSICMSOutraUF
    {
        public TImpOSICMSOutraUFCST CST { get; set; }
        public string pRedBCOutraUF { get; set; }
        public string vBCOutraUF { get; set; }
        public string pICMSOutraUF { get; set; }
        public string vICMSOutraUF { get; set; }
        public string vICMSDeson { get; set; }
        public string cBenef { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TImpOSICMSSN
    {
        public TImpOSICMSSNCST CST { get; set; }
        /// <summary>
        /// Its enum has the single member Item1, so indSN is always written as "1".
        /// </summary>
        public TImpOSICMSSNIndSN indSN { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteImpICMSUFFim
    {
        /// <summary>
        /// All ICMSUFFim values are strings written verbatim, and each is omitted when null.
        /// </summary>
        public string vBCUFFim { get; set; }
        public string pFCPUFFim { get; set; }
        public string pICMSUFFim { get; set; }
        public string pICMSInter { get; set; }
        public string vFCPUFFim { get; set; }
        public string vICMSUFFim { get; set; }
        public string vICMSUFIni { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteImpInfTribFed
    {
        /// <summary>
        /// Each of these values is independent: a null string drops just that element.
        /// </summary>
        public string vPIS { get; set; }
        public string vCOFINS { get; set; }
        public string vIR { get; set; }
        public string vINSS { get; set; }
        public string vCSLL { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteInfCTeNorm
    {
        /// <summary>
        /// infServico, infDocRef, seg and infModal are children of each infCTeNorm entry placed in
        /// infCte.Items.
        /// </summary>
        public TCTeOSInfCteInfCTeNormInfServico infServico { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("infDocRef")]
        public TCTeOSInfCteInfCTeNormInfDocRef[] infDocRef { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("seg")]
        public TCTeOSInfCteInfCTeNormSeg[] seg { get; set; }
        /// <summary>
        /// Modal content goes through infModal.Any rather than typed classes, so these types do not
        /// check it.
        /// </summary>
        public TCTeOSInfCteInfCTeNormInfModal infModal { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteInfCTeNormInfServico
    {
        public string xDescServ { get; set; }
        public TCTeOSInfCteInfCTeNormInfServicoInfQ infQ { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteInfCTeNormInfServicoInfQ
    {
        /// <summary>
        /// qCarga is text, so the caller decides its number format.
        /// </summary>
        public string qCarga { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteInfCTeNormInfDocRef
    {
        /// <summary>
        /// Items and ItemsElementName are parallel arrays: Items[i] is written under the element
        /// name in ItemsElementName[i]. For Items {"123", "1"} with ItemsElementName {nDoc, serie},
        /// the output is nDoc and then serie, so both arrays need the same length and order.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("nDoc", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("serie", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("subserie", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("dEmi", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vDoc", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType[] ItemsElementName { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteInfCTeNormSeg
    {
        /// <summary>
        /// An unset respSeg is Item4, written as "4"; the only other text is "5".
        /// </summary>
        public TCTeOSInfCteInfCTeNormSegRespSeg respSeg { get; set; }
        public string xSeg { get; set; }
        public string nApol { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteInfCTeNormInfModal
    {
        /// <summary>
        /// Holds one arbitrary XML element inside infModal, written as it stands; versaoModal is
        /// written on infModal as an attribute.
        /// </summary>
        [System.Xml.Serialization.XmlAnyElementAttribute()]
        public System.Xml.XmlElement Any { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versaoModal { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCteAutXML
    {
        /// <summary>
        /// The same CNPJ or CPF choice as the taker, but selected by ItemChoiceType1, a separate
        /// enum with the same members. Set ItemElementName to CPF when Item holds a CPF.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// Defaults to CnpjTaxId, so an unset choice writes a CNPJ element.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType1 ItemElementName { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TRespTec
    {
        /// <summary>
        /// A null idCSRT or hashCSRT drops that element, so both can be left out together.
        /// </summary>
        public string CNPJ { get; set; }
        public string xContato { get; set; }
        public string email { get; set; }
        public string fone { get; set; }
        public string idCSRT { get; set; }
        /// <summary>
        /// Serialized as base64 text, where each 3 bytes become 4 characters; a 3-byte array is
        /// written as 4 characters, and null omits the element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")]
        public byte[] hashCSRT { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeOSInfCTeSupl
    {
        /// <summary>
        /// A plain string, so the XML writer escapes characters such as an ampersand in the output.
        /// </summary>
        public string qrCodCTe { get; set; }
    }

    /// <summary>
    /// This is a different type from the TCodUfIBGE in the service status namespace. Underlying
    /// values run from 0 to 26 in declaration order: Item35 has value 19, so casting the number 35
    /// does not give Item35.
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

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TModCTOS
    {
        [System.Xml.Serialization.XmlEnumAttribute("67")]
        Item67,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum PrintTypeCode
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <summary>
    /// Underlying values are 0 to 3 while the texts are 1, 5, 7 and 8, so Item5 has value 1.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TCTeOSInfCteIdeTpEmis
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("7")]
        Item7,
        [System.Xml.Serialization.XmlEnumAttribute("8")]
        Item8,
    }

    /// <summary>
    /// Default is Item1, written as "1" for an unset tpAmb.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum OsEnvironmentType
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <summary>
    /// Underlying values 0, 1 and 2 map to the texts "0", "1" and "3", so Item3 has value 2.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum PurposeCode
    {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <summary>
    /// Only "0" and "3" can be written for procEmi; an unset value gives "0".
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TProcEmi
    {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <summary>
    /// No XmlEnum attributes, so the serializer writes and reads the member names. Underlying
    /// values run from AC = 0 to TO = 26, then EX = 27.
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

    /// <summary>
    /// Has the same first 27 members in the same order as TUf, without EX, so the underlying values
    /// match for those members. Reordering either enum breaks any conversion done by cast.
    /// </summary>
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
    /// The XmlEnum texts keep the leading zero: an unset modal is Item01, written as "01", not "1".
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TModTranspOS
    {
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
        [System.Xml.Serialization.XmlEnumAttribute("03")]
        Item03,
        [System.Xml.Serialization.XmlEnumAttribute("04")]
        Item04,
    }

    /// <summary>
    /// An unset tpServ is Item6, written as "6"; the allowed texts are 6 through 9.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TCTeOSInfCteIdeTpServ
    {
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
        [System.Xml.Serialization.XmlEnumAttribute("7")]
        Item7,
        [System.Xml.Serialization.XmlEnumAttribute("8")]
        Item8,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
    }

    /// <summary>
    /// The only allowed texts are "1", "2" and "9"; the unset value writes "1".
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TCTeOSInfCteIdeIndIEToma
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
    }

    /// <summary>
    /// An unset CRT writes "1"; the allowed texts run from "1" to "4".
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TaxRegimeCode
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
    /// One-member CST enums like this one fix the CST text of their group: value 0 always writes
    /// "00".
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TImpOSICMS00CST
    {
        [System.Xml.Serialization.XmlEnumAttribute("00")]
        Item00,
    }

    /// <summary>
    /// Item40 is value 0, Item41 is 1 and Item51 is 2; the XML text comes from XmlEnum, not from
    /// these values.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TImpOSICMS45CST
    {
        [System.Xml.Serialization.XmlEnumAttribute("40")]
        Item40,
        [System.Xml.Serialization.XmlEnumAttribute("41")]
        Item41,
        [System.Xml.Serialization.XmlEnumAttribute("51")]
        Item51,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TImpOSICMS90CST
    {
        [System.Xml.Serialization.XmlEnumAttribute("90")]
        Item90,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TImpOSICMSOutraUFCST
    {
        [System.Xml.Serialization.XmlEnumAttribute("90")]
        Item90,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TImpOSICMSSNCST
    {
        [System.Xml.Serialization.XmlEnumAttribute("90")]
        Item90,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TImpOSICMSSNIndSN
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TCTeOSInfCteInfCTeNormSegRespSeg
    {
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
    }

    /// <summary>
    /// IncludeInSchema false keeps this enum out of exported schemas; it only steers the CNPJ or
    /// CPF choice. CnpjTaxId maps to the CNPJ element through XmlEnum, while CPF maps by its own
    /// name.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        [System.Xml.Serialization.XmlEnumAttribute("CNPJ")]
        CnpjTaxId,
        CPF,
    }

    /// <summary>
    /// Mirror of ItemChoiceType for autXML; the two enums are not interchangeable types.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemChoiceType1
    {
        [System.Xml.Serialization.XmlEnumAttribute("CNPJ")]
        CnpjTaxId,
        CPF,
    }

    /// <summary>
    /// Member names double as element names for infDocRef items, so renaming a member changes the
    /// element written.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemsChoiceType
    {
        nDoc,
        serie,
        subserie,
        dEmi,
        vDoc,
    }
}
