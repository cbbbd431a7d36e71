// National NFS-e layout (DPS, NFS-e and event schemas, v1.00), xsd.exe style: the types the generated classes beside
// this file name, and the ones this provider's DPS, query and cancellation fill, with those members.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.AmbienteNacional.Serializacao.NFSeNacional.cs
{
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCDPS
    {
        /// <summary>
        /// Serialized before Signature, since XmlSerializer follows property order. TransmitirNFSe
        /// signs this element by its Id attribute after serialization.
        /// </summary>
        public TCInfDPS infDPS { get; set; }
        /// <summary>
        /// When GerarDPS builds the object this is null and nothing is written. The signature is
        /// added to the loaded XmlDocument afterward, and reading a signed DPS back puts the
        /// xmldsig Signature element here.
        /// </summary>
        [XmlAnyElement("Signature", Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public System.Xml.XmlElement Signature { get; set; }
        /// <summary>
        /// Written as an attribute of the root; GerarDPS sets "1.00".
        /// </summary>
        [XmlAttribute]
        public string versao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCInfoPrestador
    {
        /// <summary>
        /// Exactly one element is written for Item, and ItemElementName chooses whether it is named
        /// CNPJ or CPF. If the selector is never set it keeps its default, the first enum member,
        /// CNPJ.
        /// </summary>
        [XmlElement("CNPJ", typeof(string))]
        [XmlElement("CPF", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// XmlIgnore keeps the selector out of the XML; it only steers which element name Item
        /// takes.
        /// </summary>
        [XmlIgnore]
        public ItemChoiceType2 ItemElementName { get; set; }
        /// <summary>
        /// GerarDPS fills this only when Emi_Inscricao_Municipal is not blank, and only with its
        /// digits; a null string element is omitted.
        /// </summary>
        public string IM { get; set; }
        public string xNome { get; set; }
        public string fone { get; set; }
        public string email { get; set; }
        /// <summary>
        /// GerarDPS always creates this, so the element is present in every DPS it builds.
        /// </summary>
        public TCRegTrib regTrib { get; set; }
    }

    /// <summary>
    /// The member names must match the element names in the XmlElement attributes on Item exactly;
    /// renaming one breaks serialization. IncludeInSchema = false keeps this helper enum out of any
    /// generated schema.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse", IncludeInSchema = false)]
    public enum ItemChoiceType2
    {
        CNPJ,
        CPF
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCInfoPessoa
    {
        /// <summary>
        /// Same CNPJ/CPF choice as the provider, driven by ItemChoiceType1; GerarDPS picks CPF for
        /// an 11-digit document.
        /// </summary>
        [XmlElement("CNPJ", typeof(string))]
        [XmlElement("CPF", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        [XmlIgnore]
        public ItemChoiceType1 ItemElementName { get; set; }
        public string IM { get; set; }
        public string xNome { get; set; }
        /// <summary>
        /// GerarDPS sets this with a national address whenever it creates a taker.
        /// </summary>
        public TCEndereco end { get; set; }
        public string fone { get; set; }
        public string email { get; set; }
    }

    /// <summary>
    /// Separate copy of the choice enum for TCInfoPessoa, with members that mirror the XmlElement
    /// names on its Item.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse", IncludeInSchema = false)]
    public enum ItemChoiceType1
    {
        CNPJ,
        CPF
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCEndereco
    {
        /// <summary>
        /// Holds the municipality code and CEP, followed by the street-level fields.
        /// </summary>
        public TCEnderNac endNac { get; set; }
        public string xLgr { get; set; }
        public string nro { get; set; }
        /// <summary>
        /// Left null when the complement is blank, so the element is omitted instead of written
        /// empty.
        /// </summary>
        public string xCpl { get; set; }
        public string xBairro { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCEnderNac
    {
        /// <summary>
        /// Strings, so leading zeros in codes are kept as given.
        /// </summary>
        public string cMun { get; set; }
        public string CEP { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCEnderecoSimples
    {
        /// <summary>
        /// Uses the CEP directly instead of a nested endNac element.
        /// </summary>
        public string CEP { get; set; }
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xCpl { get; set; }
        public string xBairro { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCEmitente
    {
        /// <summary>
        /// Same CNPJ/CPF choice pattern, with its own selector enum ItemChoiceType3.
        /// </summary>
        [XmlElement("CNPJ", typeof(string))]
        [XmlElement("CPF", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        [XmlIgnore]
        public ItemChoiceType3 ItemElementName { get; set; }
        public string IM { get; set; }
        public string xNome { get; set; }
        public string fone { get; set; }
        public string email { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse", IncludeInSchema = false)]
    public enum ItemChoiceType3
    {
        CNPJ,
        CPF
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCInfoValores
    {
        /// <summary>
        /// Element order follows property order: the service value comes before the taxation block.
        /// </summary>
        public TCVServPrest vServPrest { get; set; }
        public TCInfoTributacao trib { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCVServPrest
    {
        /// <summary>
        /// Holds an already formatted amount; TransmitirNFSe.Valor writes it with two decimals and
        /// a dot, for example "1500.00".
        /// </summary>
        public string vServ { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCInfoTributacao
    {
        /// <summary>
        /// GerarDPS sets both, with totTrib holding the single TSTipoIndTotTrib value.
        /// </summary>
        public TCTribMunicipal tribMun { get; set; }
        public TCTribTotal totTrib { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCTribTotalMonet
    {
        /// <summary>
        /// Monetary totals are strings, so their formatting is entirely up to whoever fills them.
        /// </summary>
        public string vTotTribFed { get; set; }
        public string vTotTribEst { get; set; }
        public string vTotTribMun { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCTribTotalPercent
    {
        /// <summary>
        /// Percentages are strings as well; the serializer applies no numeric format.
        /// </summary>
        public string pTotTribFed { get; set; }
        public string pTotTribEst { get; set; }
        public string pTotTribMun { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCBeneficioMunicipal
    {
        public string nBM { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCExigSuspensa
    {
        /// <summary>
        /// Both are plain strings; no code here checks their content.
        /// </summary>
        public string tpSusp { get; set; }
        public string nProcesso { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCDocNFNFS
    {
        /// <summary>
        /// Number, model and series are each plain strings.
        /// </summary>
        public string nNFS { get; set; }
        public string modNFS { get; set; }
        public string serieNFS { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCDocOutNFSe
    {
        public string cMunNFSeMun { get; set; }
        public string nNFSeMun { get; set; }
        public string cVerifNFSeMun { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCSubstituicao
    {
        public string chSubstda { get; set; }
        /// <summary>
        /// A non-nullable enum with no matching Specified flag, so it is always written and
        /// defaults to Item01 ("01") when unset.
        /// </summary>
        public TSCodJustSubst cMotivo { get; set; }
        public string xMotivo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCLocacaoSublocacao
    {
        public string categ { get; set; }
        public string objeto { get; set; }
        public string extensao { get; set; }
        /// <summary>
        /// Written as text, like the other members here.
        /// </summary>
        public string nPostes { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCInfoObra
    {
        public string cObra { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCInfoCompl
    {
        public string idDocTec { get; set; }
        public string docRef { get; set; }
        public string xInfComp { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCPedRegEvt
    {
        /// <summary>
        /// Same layout as TCDPS: the signed block, then an optional xmldsig Signature, then the
        /// versao attribute.
        /// </summary>
        public TCInfPedReg infPedReg { get; set; }
        [XmlAnyElement("Signature", Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public System.Xml.XmlElement Signature { get; set; }
        [XmlAttribute]
        public string versao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TCInfPedReg
    {
        /// <summary>
        /// An enum value, so it is always written; unset it gives "1".
        /// </summary>
        public TSTipoAmbiente tpAmb { get; set; }
        public string verAplic { get; set; }
        /// <summary>
        /// A string, so the caller decides the date-time format.
        /// </summary>
        public string dhEvento { get; set; }
        /// <summary>
        /// The author document is written as CNPJAutor or CPFAutor, as selected by ItemElementName
        /// of type ItemChoiceType.
        /// </summary>
        [XmlElement("CNPJAutor", typeof(string))]
        [XmlElement("CPFAutor", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
        public string chNFSe { get; set; }
        public string nPedRegEvento { get; set; }
        /// <summary>
        /// Serialized under the element name e101101, whatever the C# name Item1 is.
        /// </summary>
        [XmlElement("e101101")]
        public TE101101 Item1 { get; set; }
        /// <summary>
        /// The attribute that signing refers to; it must be set before signing.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    /// <summary>
    /// Its member names must equal the element names CNPJAutor and CPFAutor on TCInfPedReg.Item.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        CNPJAutor,
        CPFAutor
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public partial class TE101101
    {
        /// <summary>
        /// An enum with one member, so the description text is always written, even when the
        /// property is never assigned.
        /// </summary>
        public TE101101XDesc xDesc { get; set; }
        /// <summary>
        /// Uses the single-digit codes of TSCodJustCanc.
        /// </summary>
        public TSCodJustCanc cMotivo { get; set; }
        public string xMotivo { get; set; }
    }

    /// <summary>
    /// XmlEnum supplies text with spaces and a hyphen, which a C# identifier cannot hold.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TE101101XDesc
    {
        [XmlEnum("Cancelamento de NFS-e")]
        CancelamentodeNFSe
    }

    /// <summary>
    /// Its member names are element names, ready for use as a choice selector.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse", IncludeInSchema = false)]
    public enum ItemChoiceType4
    {
        NFNFS,
        NFSeMun,
        chNFSe,
        chNFe,
        nDoc,
        nDocFisc
    }

    /// <summary>
    /// TransmitirNFSe maps tipopAmbiente 1 to Item1 and any other value to Item2.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSTipoAmbiente
    {
        /// <summary>
        /// In all these enums, the XmlEnum text is what reaches the XML. The C# integer values are
        /// zero-based positions, so (int)TSTipoAmbiente.Item1 is 0, not 1; casting a numeric code
        /// straight to one of these enums picks the wrong member.
        /// </summary>
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSAmbGeradorNFSe
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSTipoEmissao
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSProcEmissao
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3
    }

    /// <summary>
    /// Three-digit codes from "100" to "103".
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TStat
    {
        [XmlEnum("100")]
        Item100,
        [XmlEnum("101")]
        Item101,
        [XmlEnum("102")]
        Item102,
        [XmlEnum("103")]
        Item103
    }

    /// <summary>
    /// GerarDPS always uses Item1, which writes "1".
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSEmitenteDPS
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3
    }

    /// <summary>
    /// Codes start at "0" here, unlike most of the enums above.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSModoPrestacao
    {
        [XmlEnum("0")]
        Item0,
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3,
        [XmlEnum("4")]
        Item4
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSVincPrest
    {
        [XmlEnum("0")]
        Item0,
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3,
        [XmlEnum("4")]
        Item4,
        [XmlEnum("5")]
        Item5,
        [XmlEnum("6")]
        Item6
    }

    /// <summary>
    /// Two-digit codes: Item05 writes "05", not "5".
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSMecAFComExPrest
    {
        [XmlEnum("00")]
        Item00,
        [XmlEnum("01")]
        Item01,
        [XmlEnum("02")]
        Item02,
        [XmlEnum("03")]
        Item03,
        [XmlEnum("04")]
        Item04,
        [XmlEnum("05")]
        Item05,
        [XmlEnum("06")]
        Item06,
        [XmlEnum("07")]
        Item07,
        [XmlEnum("08")]
        Item08
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSMecAFComExToma
    {
        [XmlEnum("00")]
        Item00,
        [XmlEnum("01")]
        Item01,
        [XmlEnum("02")]
        Item02,
        [XmlEnum("03")]
        Item03,
        [XmlEnum("04")]
        Item04,
        [XmlEnum("05")]
        Item05,
        [XmlEnum("06")]
        Item06,
        [XmlEnum("07")]
        Item07,
        [XmlEnum("08")]
        Item08
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSMovTempBens
    {
        [XmlEnum("0")]
        Item0,
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSEnvMDIC
    {
        [XmlEnum("0")]
        Item0,
        [XmlEnum("1")]
        Item1
    }

    /// <summary>
    /// Eleven two-digit codes, "00" through "10".
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSCategVeic
    {
        [XmlEnum("00")]
        Item00,
        [XmlEnum("01")]
        Item01,
        [XmlEnum("02")]
        Item02,
        [XmlEnum("03")]
        Item03,
        [XmlEnum("04")]
        Item04,
        [XmlEnum("05")]
        Item05,
        [XmlEnum("06")]
        Item06,
        [XmlEnum("07")]
        Item07,
        [XmlEnum("08")]
        Item08,
        [XmlEnum("09")]
        Item09,
        [XmlEnum("10")]
        Item10
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSRodagem
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSOpConsumServ
    {
        [XmlEnum("0")]
        Item0,
        [XmlEnum("1")]
        Item1
    }

    /// <summary>
    /// GerarDPS writes Item3 ("3") when Emi_OptanteSimplesNacional is "1" and Item1 ("1")
    /// otherwise; Item2 is never chosen there.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSOpSimpNac
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3
    }

    /// <summary>
    /// Written only when the owning type's regApTribSNSpecified is true; GerarDPS sets Item1 with
    /// that flag.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSRegimeApuracaoSimpNac
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3
    }

    /// <summary>
    /// The codes jump from "6" to "9"; there is no 7 or 8. TransmitirNFSe.RegimeEspecial maps any
    /// other input to Item0 ("0").
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSRegEspTrib
    {
        [XmlEnum("0")]
        Item0,
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3,
        [XmlEnum("4")]
        Item4,
        [XmlEnum("5")]
        Item5,
        [XmlEnum("6")]
        Item6,
        [XmlEnum("9")]
        Item9
    }

    /// <summary>
    /// Ten two-digit codes, "00" through "09".
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSTipoCST
    {
        [XmlEnum("00")]
        Item00,
        [XmlEnum("01")]
        Item01,
        [XmlEnum("02")]
        Item02,
        [XmlEnum("03")]
        Item03,
        [XmlEnum("04")]
        Item04,
        [XmlEnum("05")]
        Item05,
        [XmlEnum("06")]
        Item06,
        [XmlEnum("07")]
        Item07,
        [XmlEnum("08")]
        Item08,
        [XmlEnum("09")]
        Item09
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSTipoRetPISCofins
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2
    }

    /// <summary>
    /// GerarDPS always writes Item1 ("1").
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSTribISSQN
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3,
        [XmlEnum("4")]
        Item4
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSTipoImunidadeISSQN
    {
        [XmlEnum("0")]
        Item0,
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3,
        [XmlEnum("4")]
        Item4,
        [XmlEnum("5")]
        Item5
    }

    /// <summary>
    /// Item2 when ISSQN_Retido is positive; otherwise Item1.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSTipoRetISSQN
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3
    }

    /// <summary>
    /// The single member writes "0"; GerarDPS assigns it as TCTribTotal.Item.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSTipoIndTotTrib
    {
        [XmlEnum("0")]
        Item0
    }

    /// <summary>
    /// Codes 1 to 8, then 99.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSIdeDedRed
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("3")]
        Item3,
        [XmlEnum("4")]
        Item4,
        [XmlEnum("5")]
        Item5,
        [XmlEnum("6")]
        Item6,
        [XmlEnum("7")]
        Item7,
        [XmlEnum("8")]
        Item8,
        [XmlEnum("99")]
        Item99
    }

    /// <summary>
    /// Two-digit codes, "01"–"05" and "99", unlike the single-digit cancellation codes below.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSCodJustSubst
    {
        [XmlEnum("01")]
        Item01,
        [XmlEnum("02")]
        Item02,
        [XmlEnum("03")]
        Item03,
        [XmlEnum("04")]
        Item04,
        [XmlEnum("05")]
        Item05,
        [XmlEnum("99")]
        Item99
    }

    /// <summary>
    /// Single-digit codes "1", "2" and "9"; used by TE101101.cMotivo.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSCodJustCanc
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("9")]
        Item9
    }

    /// <summary>
    /// One member whose XmlEnum text includes accented characters. The documents are written as
    /// UTF-8 without a byte-order mark, as TransmitirNFSe shows.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TE101103XDesc
    {
        [XmlEnum("Solicitação de Análise Fiscal para Cancelamento de NFS-e")]
        SolicitacaodeAnaliseFiscalparaCancelamentodeNFSe
    }

    /// <summary>
    /// Same code set as TSCodJustCanc, kept as a separate type.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TSCodJustAnaliseFiscalCanc
    {
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2,
        [XmlEnum("9")]
        Item9
    }

    /// <summary>
    /// One fixed description text, written whenever a property of this type is serialized.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public enum TE105102XDesc
    {
        [XmlEnum("Cancelamento de NFS-e por Substituição")]
        CancelamentodeNFSeporSubstituicao
    }
}
