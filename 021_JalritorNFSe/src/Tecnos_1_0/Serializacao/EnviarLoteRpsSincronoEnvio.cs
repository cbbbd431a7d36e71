// Tecnos (ABRASF 2.01) layout, xsd.exe style with nested anonymous types: EnviarLoteRpsSincronoEnvio, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Tecnos_1_0.Serializacao.EnviarLoteRpsSincronoEnvio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class EnviarLoteRpsSincronoEnvio
    {
        /// <summary>
        /// LoteRps is the root's only child; a null LoteRps gives an empty request.
        /// </summary>
        public EnviarLoteRpsSincronoEnvioLoteRps LoteRps { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRps
    {
        /// <summary>
        /// NumeroLote is a value type and is always written, so an unset batch number goes out as
        /// 0.
        /// </summary>
        public ulong NumeroLote { get; set; }
        public EnviarLoteRpsSincronoEnvioLoteRpsCpfCnpj CpfCnpj { get; set; }
        public ulong InscricaoMunicipal { get; set; }
        /// <summary>
        /// QuantidadeRps is a byte (0 to 255) that the caller fills; nothing here derives it from
        /// ListaRps.
        /// </summary>
        public byte QuantidadeRps { get; set; }
        /// <summary>
        /// ListaRps wraps exactly one Rps, because Rps is a single property rather than an array.
        /// </summary>
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRps ListaRps { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
        /// <summary>
        /// versao is a decimal attribute and is always present: it is written in invariant form, so
        /// 2.01m gives 2.01 and an unset value gives 0.
        /// </summary>
        [XmlAttribute]
        public decimal versao { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsCpfCnpj
    {
        public ulong Cnpj { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRps
    {
        /// <summary>
        /// With no XmlElement name, the child element is named after the property,
        /// tcDeclaracaoPrestacaoServico.
        /// </summary>
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRps Rps { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRps
    {
        /// <summary>
        /// The element name comes from this lowercase property name, so renaming the property
        /// renames the element in the XML.
        /// </summary>
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServico tcDeclaracaoPrestacaoServico { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServico
    {
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServico InfDeclaracaoPrestacaoServico { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServico
    {
        /// <summary>
        /// Nested Rps block inside the declaration that carries its own identification, issue date
        /// and status.
        /// </summary>
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoRps Rps { get; set; }
        /// <summary>
        /// DataType date writes only the calendar part as yyyy-MM-dd; any time of day in
        /// Competencia is dropped.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime Competencia { get; set; }
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoServico Servico { get; set; }
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoPrestador Prestador { get; set; }
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomador Tomador { get; set; }
        /// <summary>
        /// RegimeEspecialTributacao, NaturezaOperacao, IncentivoFiscal, FormaPagamento and
        /// NumeroParcelas are bytes with no Specified switch, so each is always written, as 0 when
        /// unset.
        /// </summary>
        public byte RegimeEspecialTributacao { get; set; }
        public byte NaturezaOperacao { get; set; }
        public byte IncentivoFiscal { get; set; }
        /// <summary>
        /// OutrasInformacoes is omitted when null and written as an empty element when it is an
        /// empty string.
        /// </summary>
        public string OutrasInformacoes { get; set; }
        public byte FormaPagamento { get; set; }
        /// <summary>
        /// NumeroParcelas is filled separately and is not computed from Parcelamento.Parcelas.
        /// </summary>
        public byte NumeroParcelas { get; set; }
        /// <summary>
        /// A null Parcelamento drops the whole element.
        /// </summary>
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoParcelamento Parcelamento { get; set; }
        // The declaration is signed by its lowercase "id" attribute (the transmission signs with the default attribute name).
        [XmlAttribute("id")]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoRps
    {
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoRpsIdentificacaoRps IdentificacaoRps { get; set; }
        /// <summary>
        /// Like Competencia, only the date part of DataEmissao is written.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// These three are signed sbyte values (-128 to 127), while the declaration's own
        /// NaturezaOperacao is a byte; all are written whenever the Rps block is.
        /// </summary>
        public sbyte NaturezaOperacao { get; set; }
        public sbyte OptanteSimplesNacional { get; set; }
        public sbyte IncentivadorCultural { get; set; }
        /// <summary>
        /// Status is a byte and is always written, 0 when unset.
        /// </summary>
        public byte Status { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoRpsIdentificacaoRps
    {
        /// <summary>
        /// Numero and Tipo are always written; Serie disappears when null.
        /// </summary>
        public ulong Numero { get; set; }
        public string Serie { get; set; }
        public byte Tipo { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoServico
    {
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoServicoTcDadosServico tcDadosServico { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoServicoTcDadosServico
    {
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoServicoTcDadosServicoValores Valores { get; set; }
        /// <summary>
        /// IssRetido and ResponsavelRetencao are bytes and are always written.
        /// </summary>
        public byte IssRetido { get; set; }
        public byte ResponsavelRetencao { get; set; }
        /// <summary>
        /// ItemListaServico is a decimal and keeps its stored scale on output: 1.50m writes 1.50,
        /// while 1.5m writes 1.5.
        /// </summary>
        public decimal ItemListaServico { get; set; }
        /// <summary>
        /// CodigoCnae and CodigoTributacaoMunicipio are ulong, so any leading zeros of a code are
        /// lost.
        /// </summary>
        public ulong CodigoCnae { get; set; }
        public ulong CodigoTributacaoMunicipio { get; set; }
        public string Discriminacao { get; set; }
        /// <summary>
        /// CodigoMunicipio and MunicipioIncidencia are ulong values that are always written, 0 when
        /// unset.
        /// </summary>
        public ulong CodigoMunicipio { get; set; }
        /// <summary>
        /// CodigoPais is a ushort, 0 to 65535, and is always written.
        /// </summary>
        public ushort CodigoPais { get; set; }
        public byte ExigibilidadeISS { get; set; }
        public ulong MunicipioIncidencia { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoServicoTcDadosServicoValores
    {
        /// <summary>
        /// All twelve values in Valores are decimals with no Specified switch, so each is emitted
        /// (0 when unset) and keeps the scale it was stored with.
        /// </summary>
        public decimal ValorServicos { get; set; }
        public decimal ValorDeducoes { get; set; }
        public decimal ValorPis { get; set; }
        public decimal ValorCofins { get; set; }
        public decimal ValorInss { get; set; }
        public decimal ValorIr { get; set; }
        public decimal ValorCsll { get; set; }
        public decimal OutrasRetencoes { get; set; }
        public decimal ValorIss { get; set; }
        /// <summary>
        /// Aliquota goes out exactly as stored; nothing here converts between a fraction such as
        /// 0.05 and a percentage such as 5.
        /// </summary>
        public decimal Aliquota { get; set; }
        public decimal DescontoIncondicionado { get; set; }
        public decimal DescontoCondicionado { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoPrestador
    {
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoPrestadorCpfCnpj CpfCnpj { get; set; }
        /// <summary>
        /// The provider's InscricaoMunicipal is always written, 0 when unset.
        /// </summary>
        public ulong InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoPrestadorCpfCnpj
    {
        public ulong Cnpj { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomador
    {
        /// <summary>
        /// Each null part of the Tomador (identification, Endereco, Contato) is omitted from the
        /// XML.
        /// </summary>
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorIdentificacaoTomador IdentificacaoTomador { get; set; }
        public string RazaoSocial { get; set; }
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorEndereco Endereco { get; set; }
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorContato Contato { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorIdentificacaoTomador
    {
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorIdentificacaoTomadorCpfCnpj CpfCnpj { get; set; }
        /// <summary>
        /// The tomador's InscricaoMunicipal is a ulong and is always written, even as 0.
        /// </summary>
        public ulong InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorIdentificacaoTomadorCpfCnpj
    {
        /// <summary>
        /// XmlChoiceIdentifier makes the element name follow ItemElementName: with Cnpj the number
        /// is written as a Cnpj element, with Cpf as a Cpf element, and Item holds the digits in
        /// both cases.
        /// </summary>
        [XmlElement("Cnpj", typeof(ulong))]
        [XmlElement("Cpf", typeof(ulong))]
        [XmlChoiceIdentifier("ItemElementName")]
        public ulong Item { get; set; }
        /// <summary>
        /// Not serialized itself. It defaults to Cnpj, the first enum member, so a CPF must be
        /// marked as Cpf explicitly.
        /// </summary>
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorEndereco
    {
        public string Endereco { get; set; }
        /// <summary>
        /// The street Numero is a uint and is always written, 0 when unset; the string fields
        /// around it are omitted when null.
        /// </summary>
        public uint Numero { get; set; }
        public string Complemento { get; set; }
        public string Bairro { get; set; }
        public ulong CodigoMunicipio { get; set; }
        public string Uf { get; set; }
        public ushort CodigoPais { get; set; }
        /// <summary>
        /// Cep is a ulong, so a postal code that starts with 0 loses that digit in the output.
        /// </summary>
        public ulong Cep { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorContato
    {
        /// <summary>
        /// Telefone is written only while TelefoneSpecified is true; otherwise the element is
        /// omitted even if Telefone holds a value.
        /// </summary>
        public ulong Telefone { get; set; }
        [XmlIgnore]
        public bool TelefoneSpecified { get; set; }
        /// <summary>
        /// Email is omitted when null.
        /// </summary>
        public string Email { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoParcelamento
    {
        /// <summary>
        /// Written as a Parcelas element with one tcParcelas child per array entry; a null array
        /// omits Parcelas.
        /// </summary>
        [XmlArrayItem("tcParcelas", IsNullable = false)]
        public EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoParcelamentoTcParcelas[] Parcelas { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoParcelamentoTcParcelas
    {
        /// <summary>
        /// Installment Numero and Valor are always written; DataVencimento is written date-only.
        /// </summary>
        public int Numero { get; set; }
        public decimal Valor { get; set; }
        [XmlElement(DataType = "date")]
        public DateTime DataVencimento { get; set; }
    }

    /// <summary>
    /// The two names the Cpf/Cnpj choice of the tomador can take; Cnpj comes first, so it is the
    /// default.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        Cnpj,
        Cpf
    }
}
