/*
 * Each class, property and enum member here is mapped by XmlSerializer attributes onto one element
 * or attribute of the batch. TLote_GNRE is the root and holds the slips. Each slip lists its
 * top-level elements as two parallel arrays rather than as named properties. Optional value-type
 * elements are written only when their matching *Specified flag is true. Enum members carry the
 * exact code text that XmlEnum writes. The serializer writes child elements in the order the
 * properties are declared, so moving a property changes the element order in the XML.
 */
using System.Xml.Serialization;

// Layout of the GNRE batch (lote_gnre, version 2.00) as the slip sender fills it: the batch,
// its slips and the elements each slip takes, in the portal's namespace.
namespace Jalritor.Integracoes.GuiaRecolhimento.GNRE.Schemas.lote_gnre_v2_00
{
    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    [XmlRoot(Namespace = "http://www.gnre.pe.gov.br", IsNullable = false)]
    public class TLote_GNRE
    {
        /// <summary>
        /// With XmlArrayItem and no XmlArray, the array is written inside a wrapper element named
        /// guias, and each slip becomes a TDadosGNRE child. A null array leaves out the wrapper.
        /// </summary>
        [XmlArrayItem("TDadosGNRE", IsNullable = false)]
        public TLote_GNRETDadosGNRE[] guias { get; set; }

        /// <summary>
        /// This is the batch's version attribute. It is plain text, and a null value drops the
        /// attribute.
        /// </summary>
        [XmlAttribute]
        public string versao { get; set; }
    }

    /// <summary>
    /// One slip: its top-level elements go in Items, each named by the entry of ItemsElementName
    /// at the same index.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public class TLote_GNRETDadosGNRE
    {
        /// <summary>
        /// For each i, the serializer writes Items[i] under the name held in ItemsElementName[i].
        /// Both arrays must have the same length and the elements come out in array order.
        /// valorGNRE, dataPagamento and identificadorGuia are all strings, so only the parallel
        /// entry tells them apart; an object whose type does not match the chosen name fails
        /// serialization.
        /// </summary>
        [XmlElement("ufFavorecida", typeof(TUf))]
        [XmlElement("tipoGnre", typeof(TLote_GNRETDadosGNRETipoGnre))]
        [XmlElement("contribuinteEmitente", typeof(TLote_GNRETDadosGNREContribuinteEmitente))]
        [XmlElement("itensGNRE", typeof(TLote_GNRETDadosGNREItensGNRE))]
        [XmlElement("valorGNRE", typeof(string))]
        [XmlElement("dataPagamento", typeof(string))]
        [XmlElement("identificadorGuia", typeof(string))]
        [XmlChoiceIdentifier("ItemsElementName")]
        public object[] Items { get; set; }

        /// <summary>
        /// XmlIgnore keeps this array out of the XML; it only names the entries of Items.
        /// </summary>
        [XmlElement("ItemsElementName")]
        [XmlIgnore]
        public ItemsChoiceType[] ItemsElementName { get; set; }

        [XmlAttribute]
        public TLote_GNRETDadosGNREVersao versao { get; set; }
    }

    /// <summary>
    /// These member names must match the names in the XmlElement attributes on Items exactly, and
    /// IncludeInSchema=false keeps the enum out of any generated schema.
    /// </summary>
    [XmlType(Namespace = "http://www.gnre.pe.gov.br", IncludeInSchema = false)]
    public enum ItemsChoiceType
    {
        ufFavorecida,
        tipoGnre,
        contribuinteEmitente,
        itensGNRE,
        valorGNRE,
        dataPagamento,
        identificadorGuia
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public enum TLote_GNRETDadosGNREVersao
    {
        /// <summary>
        /// This is the only member and also the enum's default. Because the slip's versao attribute
        /// has no Specified flag, it is always written as "2.00", even when it is never set.
        /// </summary>
        [XmlEnum("2.00")]
        Item200
    }

    /// <summary>
    /// 0: one slip per document; 1: several documents; 2: one document, several revenues.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public enum TLote_GNRETDadosGNRETipoGnre
    {
        /// <summary>
        /// The slip type is written as its digit text, for example Item1 as "1".
        /// </summary>
        [XmlEnum("0")]
        Item0,
        [XmlEnum("1")]
        Item1,
        [XmlEnum("2")]
        Item2
    }

    [XmlType(Namespace = "http://www.gnre.pe.gov.br")]
    public enum TUf
    {
        /// <summary>
        /// State codes are written exactly as the member names, for example SP as "SP".
        /// </summary>
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }

    [XmlType(Namespace = "http://www.gnre.pe.gov.br")]
    public enum TMes
    {
        /// <summary>
        /// XmlEnum keeps the leading zero: Item03 is written as "03", not "3".
        /// </summary>
        [XmlEnum("01")] Item01,
        [XmlEnum("02")] Item02,
        [XmlEnum("03")] Item03,
        [XmlEnum("04")] Item04,
        [XmlEnum("05")] Item05,
        [XmlEnum("06")] Item06,
        [XmlEnum("07")] Item07,
        [XmlEnum("08")] Item08,
        [XmlEnum("09")] Item09,
        [XmlEnum("10")] Item10,
        [XmlEnum("11")] Item11,
        [XmlEnum("12")] Item12
    }

    /// <summary>
    /// A taxpayer is named by one of CNPJ, CPF or state registration; the ones left null are not
    /// written.
    /// </summary>
    [XmlType(Namespace = "http://www.gnre.pe.gov.br")]
    public class TIdentificacao2
    {
        public string CNPJ { get; set; }
        public string CPF { get; set; }
        public string IE { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public class TLote_GNRETDadosGNREContribuinteEmitente
    {
        public TIdentificacao2 identificacao { get; set; }
        public string razaoSocial { get; set; }
        public string endereco { get; set; }
        public string municipio { get; set; }
        public TUf uf { get; set; }
        /// <summary>
        /// uf is a value type and would otherwise always be written, as AC by default. If it is set
        /// to SP but this flag is left false, no uf element appears.
        /// </summary>
        [XmlIgnore]
        public bool ufSpecified { get; set; }
        public string cep { get; set; }
        public string telefone { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public class TLote_GNRETDadosGNREItensGNRE
    {
        /// <summary>
        /// XmlElement on an array writes each entry as a repeated item element directly inside
        /// itensGNRE, with no extra wrapper.
        /// </summary>
        [XmlElement("item")]
        public TLote_GNRETDadosGNREItensGNREItem[] item { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public class TLote_GNRETDadosGNREItensGNREItem
    {
        /// <summary>
        /// The amounts and dates here are strings, so the caller must already have formatted them
        /// as the portal expects; the serializer does no number or date formatting.
        /// </summary>
        public string receita { get; set; }
        public string detalhamentoReceita { get; set; }
        public TLote_GNRETDadosGNREItensGNREItemDocumentoOrigem documentoOrigem { get; set; }
        public string produto { get; set; }
        public TLote_GNRETDadosGNREItensGNREItemReferencia referencia { get; set; }
        public string dataVencimento { get; set; }
        /// <summary>
        /// Each amount becomes its own sibling valor element inside the item.
        /// </summary>
        [XmlElement("valor")]
        public TLote_GNRETDadosGNREItensGNREItemValor[] valor { get; set; }
        public string convenio { get; set; }
        public TLote_GNRETDadosGNREItensGNREItemContribuinteDestinatario contribuinteDestinatario { get; set; }
        /// <summary>
        /// The extra fields are written inside a camposExtras wrapper as campoExtra children. A
        /// null array omits the wrapper.
        /// </summary>
        [XmlArrayItem("campoExtra", IsNullable = false)]
        public TLote_GNRETDadosGNREItensGNREItemCampoExtra[] camposExtras { get; set; }
    }

    /// <summary>
    /// The origin document's number or access key, with its kind code as the tipo attribute.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public class TLote_GNRETDadosGNREItensGNREItemDocumentoOrigem
    {
        [XmlAttribute]
        public string tipo { get; set; }
        /// <summary>
        /// XmlText places Value as the element's content: &lt;documentoOrigem
        /// tipo="..."&gt;Value&lt;/documentoOrigem&gt;.
        /// </summary>
        [XmlText]
        public string Value { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public class TLote_GNRETDadosGNREItensGNREItemReferencia
    {
        public TLote_GNRETDadosGNREItensGNREItemReferenciaPeriodo periodo { get; set; }
        /// <summary>
        /// periodo is written only when this flag is true; otherwise it is left out rather than
        /// sent as "0".
        /// </summary>
        [XmlIgnore]
        public bool periodoSpecified { get; set; }
        public TMes mes { get; set; }
        /// <summary>
        /// mes works the same way; without the flag it is left out instead of being written as
        /// "01".
        /// </summary>
        [XmlIgnore]
        public bool mesSpecified { get; set; }
        public string ano { get; set; }
        public string parcela { get; set; }
    }

    /// <summary>
    /// 0 monthly, 1 first fortnight, 2 second fortnight, 3 first ten days, 4 second ten days,
    /// 5 third ten days.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public enum TLote_GNRETDadosGNREItensGNREItemReferenciaPeriodo
    {
        [XmlEnum("0")] Item0,
        [XmlEnum("1")] Item1,
        [XmlEnum("2")] Item2,
        [XmlEnum("3")] Item3,
        [XmlEnum("4")] Item4,
        [XmlEnum("5")] Item5
    }

    /// <summary>
    /// An amount of the slip, its kind as the tipo attribute (11 principal ICMS, 12 principal FCP,
    /// 21/22 updated, 31/32 interest, 41/42 fine).
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public class TLote_GNRETDadosGNREItensGNREItemValor
    {
        /// <summary>
        /// This value-type attribute has no Specified flag, so it is always written; when it is
        /// never set it reads "11".
        /// </summary>
        [XmlAttribute]
        public TLote_GNRETDadosGNREItensGNREItemValorTipo tipo { get; set; }
        [XmlText]
        public string Value { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public enum TLote_GNRETDadosGNREItensGNREItemValorTipo
    {
        [XmlEnum("11")] Item11,
        [XmlEnum("12")] Item12,
        [XmlEnum("21")] Item21,
        [XmlEnum("22")] Item22,
        [XmlEnum("31")] Item31,
        [XmlEnum("32")] Item32,
        [XmlEnum("41")] Item41,
        [XmlEnum("42")] Item42
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public class TLote_GNRETDadosGNREItensGNREItemContribuinteDestinatario
    {
        public TIdentificacao2 identificacao { get; set; }
        public string razaoSocial { get; set; }
        public string municipio { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.gnre.pe.gov.br")]
    public class TLote_GNRETDadosGNREItensGNREItemCampoExtra
    {
        /// <summary>
        /// codigo is an int with no Specified flag, so it is always written, as 0 when unset.
        /// </summary>
        public int codigo { get; set; }
        public string valor { get; set; }
    }
}
