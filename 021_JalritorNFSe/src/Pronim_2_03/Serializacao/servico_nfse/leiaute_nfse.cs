// ABRASF NFS-e layout classes (xsd.exe style) with the members this provider's code uses.
using System;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Pronim_2_03.Serializacao.servico_nfse
{
    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcCpfCnpj
    {
        /// <summary>
        /// The serializer picks the element name for this one string from ItemElementName: the text
        /// is written as either Cnpj or Cpf, never both. The queries set Cnpj when the stored
        /// document has more than 11 characters, so a 14-digit value goes out as Cnpj and an
        /// 11-digit one as Cpf. On reading, the serializer sets ItemElementName from whichever
        /// element it finds.
        /// </summary>
        [XmlElement("Cnpj", typeof(string))]
        [XmlElement("Cpf", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// XmlIgnore keeps this from being written as an element of its own; it only steers Item.
        /// Cnpj is the enum's first member, so an object whose choice is never set writes Item as
        /// Cnpj.
        /// </summary>
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcEndereco
    {
        /// <summary>
        /// The string members here are written only when not null, since the serializer omits null
        /// reference members unless IsNullable is set.
        /// </summary>
        public string Endereco { get; set; }
        public string Numero { get; set; }
        public string Complemento { get; set; }
        public string Bairro { get; set; }
        /// <summary>
        /// The XxxSpecified convention applies: with CodigoMunicipioSpecified false, the element is
        /// left out even though the int holds 0. The flag and the value must both be set for the
        /// code to be sent.
        /// </summary>
        public int CodigoMunicipio { get; set; }
        [XmlIgnore]
        public bool CodigoMunicipioSpecified { get; set; }
        /// <summary>
        /// Written as the member name, such as SP. With UfSpecified false the element is omitted,
        /// so the AC default is never sent by accident.
        /// </summary>
        public tsUf Uf { get; set; }
        [XmlIgnore]
        public bool UfSpecified { get; set; }
        /// <summary>
        /// A null Cep is omitted, not written as an empty element.
        /// </summary>
        public string Cep { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcContato
    {
        /// <summary>
        /// Both contact fields are optional strings; a null one produces no element.
        /// </summary>
        public string Telefone { get; set; }
        public string Email { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoRps
    {
        /// <summary>
        /// Numero is a string, but the by-RPS query fills it from a parsed long, so it carries no
        /// leading zeros. Serie is copied as stored. Tipo is an sbyte, so only -128 to 127 fit, and
        /// Convert.ToSByte in the query builder throws outside that range.
        /// </summary>
        public string Numero { get; set; }
        public string Serie { get; set; }
        public sbyte Tipo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoPrestador
    {
        /// <summary>
        /// Both queries fill this type. The batch query sends InscricaoMunicipal as a parsed
        /// number, while the by-RPS query sends the stored text.
        /// </summary>
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoTomador
    {
        /// <summary>
        /// This has the same shape as the provider identification but is a separate type. The
        /// by-RPS reply handler reads the recipient's CpfCnpj by searching the reply's nodes, not
        /// through this class.
        /// </summary>
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDadosTomador
    {
        /// <summary>
        /// Each nested part is a reference, so a null one drops its whole element from the output.
        /// </summary>
        public tcIdentificacaoTomador IdentificacaoTomador { get; set; }
        public string RazaoSocial { get; set; }
        public tcEndereco Endereco { get; set; }
        public tcContato Contato { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDadosConstrucaoCivil
    {
        /// <summary>
        /// Both fields are plain strings and are omitted when null.
        /// </summary>
        public string CodigoObra { get; set; }
        public string Art { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcValoresDeclaracaoServico
    {
        /// <summary>
        /// ValorServicos has no Specified flag, so it is always written, including 0. Decimals are
        /// written in invariant form, so 1500.5 becomes 1500.5 with a dot.
        /// </summary>
        public decimal ValorServicos { get; set; }
        /// <summary>
        /// Each of the following values is paired with a Specified flag. Setting ValorIss to 30
        /// without setting ValorIssSpecified to true sends no ValorIss element at all.
        /// </summary>
        public decimal ValorDeducoes { get; set; }
        [XmlIgnore]
        public bool ValorDeducoesSpecified { get; set; }
        public decimal ValorPis { get; set; }
        [XmlIgnore]
        public bool ValorPisSpecified { get; set; }
        public decimal ValorCofins { get; set; }
        [XmlIgnore]
        public bool ValorCofinsSpecified { get; set; }
        public decimal ValorInss { get; set; }
        [XmlIgnore]
        public bool ValorInssSpecified { get; set; }
        public decimal ValorIr { get; set; }
        [XmlIgnore]
        public bool ValorIrSpecified { get; set; }
        public decimal ValorCsll { get; set; }
        [XmlIgnore]
        public bool ValorCsllSpecified { get; set; }
        public decimal OutrasRetencoes { get; set; }
        [XmlIgnore]
        public bool OutrasRetencoesSpecified { get; set; }
        public decimal ValorIss { get; set; }
        [XmlIgnore]
        public bool ValorIssSpecified { get; set; }
        /// <summary>
        /// This is the outgoing rate. The reply handler reads Aliquota from the reply XML by tag
        /// name and does not use this class.
        /// </summary>
        public decimal Aliquota { get; set; }
        [XmlIgnore]
        public bool AliquotaSpecified { get; set; }
        public decimal DescontoIncondicionado { get; set; }
        [XmlIgnore]
        public bool DescontoIncondicionadoSpecified { get; set; }
        public decimal DescontoCondicionado { get; set; }
        [XmlIgnore]
        public bool DescontoCondicionadoSpecified { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDadosServico
    {
        public tcValoresDeclaracaoServico Valores { get; set; }
        /// <summary>
        /// IssRetido and ExigibilidadeISS have no Specified flag, so they are always written, with
        /// 0 when never set. ResponsavelRetencao is sent only when its flag is true.
        /// </summary>
        public sbyte IssRetido { get; set; }
        public sbyte ResponsavelRetencao { get; set; }
        [XmlIgnore]
        public bool ResponsavelRetencaoSpecified { get; set; }
        /// <summary>
        /// There is no Specified flag, so this is always written. The default is the enum's first
        /// member, which is written as 01.01, whether or not it was chosen.
        /// </summary>
        public tsItemListaServico ItemListaServico { get; set; }
        /// <summary>
        /// CodigoCnae and MunicipioIncidencia are optional ints controlled by their flags, while
        /// CodigoMunicipio is always written, as 0 when unset.
        /// </summary>
        public int CodigoCnae { get; set; }
        [XmlIgnore]
        public bool CodigoCnaeSpecified { get; set; }
        public string CodigoTributacaoMunicipio { get; set; }
        public string Discriminacao { get; set; }
        public int CodigoMunicipio { get; set; }
        public sbyte ExigibilidadeISS { get; set; }
        public int MunicipioIncidencia { get; set; }
        [XmlIgnore]
        public bool MunicipioIncidenciaSpecified { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcInfRps
    {
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        /// <summary>
        /// DataType date writes only the date part in yyyy-MM-dd form, so the time of day on
        /// DataEmissao is dropped.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// Status is always written.
        /// </summary>
        public sbyte Status { get; set; }
        /// <summary>
        /// Id is written as an attribute of the element, not as a child, and is omitted when null.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcInfDeclaracaoPrestacaoServico
    {
        public tcInfRps Rps { get; set; }
        /// <summary>
        /// Like DataEmissao, Competencia is sent without its time part.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime Competencia { get; set; }
        public tcDadosServico Servico { get; set; }
        public tcIdentificacaoPrestador Prestador { get; set; }
        public tcDadosTomador Tomador { get; set; }
        public tcDadosConstrucaoCivil ConstrucaoCivil { get; set; }
        /// <summary>
        /// RegimeEspecialTributacao is sent only when its flag is set. OptanteSimplesNacional and
        /// IncentivoFiscal are always written.
        /// </summary>
        public sbyte RegimeEspecialTributacao { get; set; }
        [XmlIgnore]
        public bool RegimeEspecialTributacaoSpecified { get; set; }
        public sbyte OptanteSimplesNacional { get; set; }
        public sbyte IncentivoFiscal { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDeclaracaoPrestacaoServico
    {
        /// <summary>
        /// This is a wrapper that only nests the Inf element one level deeper.
        /// </summary>
        public tcInfDeclaracaoPrestacaoServico InfDeclaracaoPrestacaoServico { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcLoteRps
    {
        public string NumeroLote { get; set; }
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// QuantidadeRps is a separate field that nothing in this class derives from ListaRps, so
        /// the caller must keep it equal to the array length.
        /// </summary>
        public int QuantidadeRps { get; set; }
        /// <summary>
        /// The array becomes one ListaRps element with one Rps child for each entry.
        /// </summary>
        [XmlArrayItem("Rps", IsNullable = false)]
        public tcDeclaracaoPrestacaoServico[] ListaRps { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
        /// <summary>
        /// versao is written as an attribute of LoteRps next to Id.
        /// </summary>
        [XmlAttribute]
        public string versao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoNfse
    {
        /// <summary>
        /// This is the NFSe identification used inside the cancel request. CodigoMunicipio has no
        /// flag, so it is always written.
        /// </summary>
        public string Numero { get; set; }
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        public int CodigoMunicipio { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcInfPedidoCancelamento
    {
        public tcIdentificacaoNfse IdentificacaoNfse { get; set; }
        /// <summary>
        /// CodigoCancelamento is sent only with CodigoCancelamentoSpecified set.
        /// </summary>
        public sbyte CodigoCancelamento { get; set; }
        [XmlIgnore]
        public bool CodigoCancelamentoSpecified { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcPedidoCancelamento
    {
        /// <summary>
        /// This is a wrapper around the cancel request data.
        /// </summary>
        public tcInfPedidoCancelamento InfPedidoCancelamento { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcCancelamentoNfse
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class ConsultarLoteRpsEnvio
    {
        /// <summary>
        /// With no ElementName on XmlRoot, the root element takes the class name and declares the
        /// ABRASF namespace as the default xmlns. The query code removes exactly that xmlns text
        /// after serializing.
        /// </summary>
        public tcIdentificacaoPrestador Prestador { get; set; }
        /// <summary>
        /// Protocolo is copied from the note's NumeroProtocolo without any change.
        /// </summary>
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class ConsultarNfseRpsEnvio
    {
        /// <summary>
        /// IdentificacaoRps is declared before Prestador, which is the order the two children take
        /// in the by-RPS request.
        /// </summary>
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        public tcIdentificacaoPrestador Prestador { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class EnviarLoteRpsEnvio
    {
        /// <summary>
        /// This is the root for sending a batch, holding a single LoteRps.
        /// </summary>
        public tcLoteRps LoteRps { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
        /// <summary>
        /// This is the root for a cancel request, holding one Pedido.
        /// </summary>
        public tcPedidoCancelamento Pedido { get; set; }
    }

    /// <summary>
    /// IncludeInSchema false marks this enum as a serializer helper for the Cnpj/Cpf choice and not
    /// a type of the schema.
    /// </summary>
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        /// <summary>
        /// Cnpj is value 0, the default for a new tcCpfCnpj.
        /// </summary>
        Cnpj,
        Cpf
    }

    /// <summary>
    /// The 27 members are written by name. Reading a reply with a code not listed here makes the
    /// serializer throw.
    /// </summary>
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public enum tsUf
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
        TO
    }

    /// <summary>Items of the national service list (LC 116/2003), written as "01.01"; vetoed items have none.</summary>
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public enum tsItemListaServico
    {
        /// <summary>
        /// The C# names cannot contain a dot, so XmlEnum supplies the written text: Item0101 goes
        /// out as 01.01, and reading 01.01 yields Item0101.
        /// </summary>
        [XmlEnum("01.01")]
        Item0101,
        [XmlEnum("01.02")]
        Item0102,
        [XmlEnum("01.03")]
        Item0103,
        [XmlEnum("01.04")]
        Item0104,
        [XmlEnum("01.05")]
        Item0105,
        [XmlEnum("01.06")]
        Item0106,
        [XmlEnum("01.07")]
        Item0107,
        [XmlEnum("01.08")]
        Item0108,
        [XmlEnum("01.09")]
        Item0109,
        [XmlEnum("02.01")]
        Item0201,
        /// <summary>
        /// The list jumps from 02.01 to 03.02, so no member writes 03.01.
        /// </summary>
        [XmlEnum("03.02")]
        Item0302,
        [XmlEnum("03.03")]
        Item0303,
        [XmlEnum("03.04")]
        Item0304,
        [XmlEnum("03.05")]
        Item0305,
        [XmlEnum("04.01")]
        Item0401,
        [XmlEnum("04.02")]
        Item0402,
        [XmlEnum("04.03")]
        Item0403,
        [XmlEnum("04.04")]
        Item0404,
        [XmlEnum("04.05")]
        Item0405,
        [XmlEnum("04.06")]
        Item0406,
        [XmlEnum("04.07")]
        Item0407,
        [XmlEnum("04.08")]
        Item0408,
        [XmlEnum("04.09")]
        Item0409,
        [XmlEnum("04.10")]
        Item0410,
        [XmlEnum("04.11")]
        Item0411,
        [XmlEnum("04.12")]
        Item0412,
        [XmlEnum("04.13")]
        Item0413,
        [XmlEnum("04.14")]
        Item0414,
        [XmlEnum("04.15")]
        Item0415,
        [XmlEnum("04.16")]
        Item0416,
        [XmlEnum("04.17")]
        Item0417,
        [XmlEnum("04.18")]
        Item0418,
        [XmlEnum("04.19")]
        Item0419,
        [XmlEnum("04.20")]
        Item0420,
        [XmlEnum("04.21")]
        Item0421,
        [XmlEnum("04.22")]
        Item0422,
        [XmlEnum("04.23")]
        Item0423,
        [XmlEnum("05.01")]
        Item0501,
        [XmlEnum("05.02")]
        Item0502,
        [XmlEnum("05.03")]
        Item0503,
        [XmlEnum("05.04")]
        Item0504,
        [XmlEnum("05.05")]
        Item0505,
        [XmlEnum("05.06")]
        Item0506,
        [XmlEnum("05.07")]
        Item0507,
        [XmlEnum("05.08")]
        Item0508,
        [XmlEnum("05.09")]
        Item0509,
        [XmlEnum("06.01")]
        Item0601,
        [XmlEnum("06.02")]
        Item0602,
        [XmlEnum("06.03")]
        Item0603,
        [XmlEnum("06.04")]
        Item0604,
        [XmlEnum("06.05")]
        Item0605,
        [XmlEnum("06.06")]
        Item0606,
        [XmlEnum("07.01")]
        Item0701,
        [XmlEnum("07.02")]
        Item0702,
        [XmlEnum("07.03")]
        Item0703,
        [XmlEnum("07.04")]
        Item0704,
        [XmlEnum("07.05")]
        Item0705,
        [XmlEnum("07.06")]
        Item0706,
        [XmlEnum("07.07")]
        Item0707,
        [XmlEnum("07.08")]
        Item0708,
        [XmlEnum("07.09")]
        Item0709,
        [XmlEnum("07.10")]
        Item0710,
        [XmlEnum("07.11")]
        Item0711,
        [XmlEnum("07.12")]
        Item0712,
        [XmlEnum("07.13")]
        Item0713,
        /// <summary>
        /// Between 07.13 and 07.16 there are no members, so codes 07.14 and 07.15 cannot be set or
        /// read.
        /// </summary>
        [XmlEnum("07.16")]
        Item0716,
        [XmlEnum("07.17")]
        Item0717,
        [XmlEnum("07.18")]
        Item0718,
        [XmlEnum("07.19")]
        Item0719,
        [XmlEnum("07.20")]
        Item0720,
        [XmlEnum("07.21")]
        Item0721,
        [XmlEnum("07.22")]
        Item0722,
        [XmlEnum("08.01")]
        Item0801,
        [XmlEnum("08.02")]
        Item0802,
        [XmlEnum("09.01")]
        Item0901,
        [XmlEnum("09.02")]
        Item0902,
        [XmlEnum("09.03")]
        Item0903,
        [XmlEnum("10.01")]
        Item1001,
        [XmlEnum("10.02")]
        Item1002,
        [XmlEnum("10.03")]
        Item1003,
        [XmlEnum("10.04")]
        Item1004,
        [XmlEnum("10.05")]
        Item1005,
        [XmlEnum("10.06")]
        Item1006,
        [XmlEnum("10.07")]
        Item1007,
        [XmlEnum("10.08")]
        Item1008,
        [XmlEnum("10.09")]
        Item1009,
        [XmlEnum("10.10")]
        Item1010,
        [XmlEnum("11.01")]
        Item1101,
        [XmlEnum("11.02")]
        Item1102,
        [XmlEnum("11.03")]
        Item1103,
        [XmlEnum("11.04")]
        Item1104,
        [XmlEnum("11.05")]
        Item1105,
        [XmlEnum("12.01")]
        Item1201,
        [XmlEnum("12.02")]
        Item1202,
        [XmlEnum("12.03")]
        Item1203,
        [XmlEnum("12.04")]
        Item1204,
        [XmlEnum("12.05")]
        Item1205,
        [XmlEnum("12.06")]
        Item1206,
        [XmlEnum("12.07")]
        Item1207,
        [XmlEnum("12.08")]
        Item1208,
        [XmlEnum("12.09")]
        Item1209,
        [XmlEnum("12.10")]
        Item1210,
        [XmlEnum("12.11")]
        Item1211,
        [XmlEnum("12.12")]
        Item1212,
        [XmlEnum("12.13")]
        Item1213,
        [XmlEnum("12.14")]
        Item1214,
        [XmlEnum("12.15")]
        Item1215,
        [XmlEnum("12.16")]
        Item1216,
        [XmlEnum("12.17")]
        Item1217,
        /// <summary>
        /// Group 13 starts at 13.02, so no member writes 13.01.
        /// </summary>
        [XmlEnum("13.02")]
        Item1302,
        [XmlEnum("13.03")]
        Item1303,
        [XmlEnum("13.04")]
        Item1304,
        [XmlEnum("13.05")]
        Item1305,
        [XmlEnum("14.01")]
        Item1401,
        [XmlEnum("14.02")]
        Item1402,
        [XmlEnum("14.03")]
        Item1403,
        [XmlEnum("14.04")]
        Item1404,
        [XmlEnum("14.05")]
        Item1405,
        [XmlEnum("14.06")]
        Item1406,
        [XmlEnum("14.07")]
        Item1407,
        [XmlEnum("14.08")]
        Item1408,
        [XmlEnum("14.09")]
        Item1409,
        [XmlEnum("14.10")]
        Item1410,
        [XmlEnum("14.11")]
        Item1411,
        [XmlEnum("14.12")]
        Item1412,
        [XmlEnum("14.13")]
        Item1413,
        [XmlEnum("14.14")]
        Item1414,
        [XmlEnum("15.01")]
        Item1501,
        [XmlEnum("15.02")]
        Item1502,
        [XmlEnum("15.03")]
        Item1503,
        [XmlEnum("15.04")]
        Item1504,
        [XmlEnum("15.05")]
        Item1505,
        [XmlEnum("15.06")]
        Item1506,
        [XmlEnum("15.07")]
        Item1507,
        [XmlEnum("15.08")]
        Item1508,
        [XmlEnum("15.09")]
        Item1509,
        [XmlEnum("15.10")]
        Item1510,
        [XmlEnum("15.11")]
        Item1511,
        [XmlEnum("15.12")]
        Item1512,
        [XmlEnum("15.13")]
        Item1513,
        [XmlEnum("15.14")]
        Item1514,
        [XmlEnum("15.15")]
        Item1515,
        [XmlEnum("15.16")]
        Item1516,
        [XmlEnum("15.17")]
        Item1517,
        [XmlEnum("15.18")]
        Item1518,
        [XmlEnum("16.01")]
        Item1601,
        [XmlEnum("16.02")]
        Item1602,
        [XmlEnum("17.01")]
        Item1701,
        [XmlEnum("17.02")]
        Item1702,
        [XmlEnum("17.03")]
        Item1703,
        [XmlEnum("17.04")]
        Item1704,
        [XmlEnum("17.05")]
        Item1705,
        [XmlEnum("17.06")]
        Item1706,
        /// <summary>
        /// 17.07 has no member; 17.06 is followed directly by 17.08.
        /// </summary>
        [XmlEnum("17.08")]
        Item1708,
        [XmlEnum("17.09")]
        Item1709,
        [XmlEnum("17.10")]
        Item1710,
        [XmlEnum("17.11")]
        Item1711,
        [XmlEnum("17.12")]
        Item1712,
        [XmlEnum("17.13")]
        Item1713,
        [XmlEnum("17.14")]
        Item1714,
        [XmlEnum("17.15")]
        Item1715,
        [XmlEnum("17.16")]
        Item1716,
        [XmlEnum("17.17")]
        Item1717,
        [XmlEnum("17.18")]
        Item1718,
        [XmlEnum("17.19")]
        Item1719,
        [XmlEnum("17.20")]
        Item1720,
        [XmlEnum("17.21")]
        Item1721,
        [XmlEnum("17.22")]
        Item1722,
        [XmlEnum("17.23")]
        Item1723,
        [XmlEnum("17.24")]
        Item1724,
        [XmlEnum("17.25")]
        Item1725,
        [XmlEnum("18.01")]
        Item1801,
        [XmlEnum("19.01")]
        Item1901,
        [XmlEnum("20.01")]
        Item2001,
        [XmlEnum("20.02")]
        Item2002,
        [XmlEnum("20.03")]
        Item2003,
        [XmlEnum("21.01")]
        Item2101,
        [XmlEnum("22.01")]
        Item2201,
        [XmlEnum("23.01")]
        Item2301,
        [XmlEnum("24.01")]
        Item2401,
        [XmlEnum("25.01")]
        Item2501,
        [XmlEnum("25.02")]
        Item2502,
        [XmlEnum("25.03")]
        Item2503,
        [XmlEnum("25.04")]
        Item2504,
        [XmlEnum("25.05")]
        Item2505,
        [XmlEnum("26.01")]
        Item2601,
        [XmlEnum("27.01")]
        Item2701,
        [XmlEnum("28.01")]
        Item2801,
        [XmlEnum("29.01")]
        Item2901,
        [XmlEnum("30.01")]
        Item3001,
        [XmlEnum("31.01")]
        Item3101,
        [XmlEnum("32.01")]
        Item3201,
        [XmlEnum("33.01")]
        Item3301,
        [XmlEnum("34.01")]
        Item3401,
        [XmlEnum("35.01")]
        Item3501,
        [XmlEnum("36.01")]
        Item3601,
        [XmlEnum("37.01")]
        Item3701,
        [XmlEnum("38.01")]
        Item3801,
        [XmlEnum("39.01")]
        Item3901,
        /// <summary>
        /// This last member covers 40.01. A service code above it, or in any gap, cannot be
        /// serialized, and it makes deserialization fail.
        /// </summary>
        [XmlEnum("40.01")]
        Item4001
    }

}
