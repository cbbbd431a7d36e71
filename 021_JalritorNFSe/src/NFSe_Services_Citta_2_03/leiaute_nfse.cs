// ABRASF NFS-e layout classes (xsd.exe style) with the members this provider's code uses.
using System;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.NFSe_Services_Citta_2_03
{
    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcCpfCnpj
    {
        /// <summary>
        /// Both are plain, independent elements: each non-null one is written. Setting both writes
        /// both, and leaving one null omits it.
        /// </summary>
        public string Cnpj { get; set; }
        public string Cpf { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcEndereco
    {
        public string Endereco { get; set; }
        public string Numero { get; set; }
        public string Complemento { get; set; }
        public string Bairro { get; set; }
        /// <summary>
        /// Written only when CodigoMunicipioSpecified is true; on read the flag becomes true when
        /// the element is present.
        /// </summary>
        public int CodigoMunicipio { get; set; }
        [XmlIgnore]
        public bool CodigoMunicipioSpecified { get; set; }
        public string Uf { get; set; }
        public string Cep { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcContato
    {
        public string Telefone { get; set; }
        public string Email { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoRps
    {
        /// <summary>
        /// Numero is a string, so any leading zeros stay as typed.
        /// </summary>
        public string Numero { get; set; }
        public string Serie { get; set; }
        /// <summary>
        /// Tipo reaches the XML only with TipoSpecified true. A Numero and Serie set on their own
        /// produce no Tipo element.
        /// </summary>
        public sbyte Tipo { get; set; }
        [XmlIgnore]
        public bool TipoSpecified { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoPrestador
    {
        /// <summary>
        /// A null CpfCnpj produces no element, and the same holds for InscricaoMunicipal.
        /// </summary>
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoTomador
    {
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDadosIntermediario
    {
        /// <summary>
        /// A null RazaoSocial omits the element, and a null Intermediario omits the whole block.
        /// </summary>
        public string RazaoSocial { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDadosTomador
    {
        /// <summary>
        /// Any of these left null is omitted, so a tomador with only RazaoSocial set writes just
        /// that element.
        /// </summary>
        public tcIdentificacaoTomador IdentificacaoTomador { get; set; }
        public string RazaoSocial { get; set; }
        public tcEndereco Endereco { get; set; }
        /// <summary>
        /// A null Contato omits the element entirely. Telefone and Email are each written only when
        /// non-null.
        /// </summary>
        public tcContato Contato { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcValoresDeclaracaoServico
    {
        /// <summary>
        /// Unlike the Megasoft layout, even ValorServicos has a Specified flag here, so leaving
        /// ValorServicosSpecified false drops the service value from the XML. Amounts are double,
        /// so a computed 0.1 + 0.2 reaches the XML as 0.30000000000000004 unless it is rounded
        /// first.
        /// </summary>
        public double ValorServicos { get; set; }
        [XmlIgnore]
        public bool ValorServicosSpecified { get; set; }
        /// <summary>
        /// Every amount below follows the same rule: it is written only when its Specified flag is
        /// true, so 0 with the flag set is written as 0, while 0 without the flag is absent.
        /// </summary>
        public double ValorDeducoes { get; set; }
        [XmlIgnore]
        public bool ValorDeducoesSpecified { get; set; }
        public double ValorPis { get; set; }
        [XmlIgnore]
        public bool ValorPisSpecified { get; set; }
        public double ValorCofins { get; set; }
        [XmlIgnore]
        public bool ValorCofinsSpecified { get; set; }
        public double ValorInss { get; set; }
        [XmlIgnore]
        public bool ValorInssSpecified { get; set; }
        public double ValorIr { get; set; }
        [XmlIgnore]
        public bool ValorIrSpecified { get; set; }
        public double ValorCsll { get; set; }
        [XmlIgnore]
        public bool ValorCsllSpecified { get; set; }
        public double OutrasRetencoes { get; set; }
        [XmlIgnore]
        public bool OutrasRetencoesSpecified { get; set; }
        public double ValorIss { get; set; }
        [XmlIgnore]
        public bool ValorIssSpecified { get; set; }
        /// <summary>
        /// Aliquota is a double with no unit attached, so the rate is written exactly as assigned.
        /// </summary>
        public double Aliquota { get; set; }
        [XmlIgnore]
        public bool AliquotaSpecified { get; set; }
        public double DescontoIncondicionado { get; set; }
        [XmlIgnore]
        public bool DescontoIncondicionadoSpecified { get; set; }
        public double DescontoCondicionado { get; set; }
        [XmlIgnore]
        public bool DescontoCondicionadoSpecified { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDadosServico
    {
        public tcValoresDeclaracaoServico Valores { get; set; }
        /// <summary>
        /// No Specified flag, so IssRetido is always written, as 0 if never set.
        /// </summary>
        public sbyte IssRetido { get; set; }
        /// <summary>
        /// Unlike IssRetido, ResponsavelRetencao appears only when ResponsavelRetencaoSpecified is
        /// true.
        /// </summary>
        public sbyte ResponsavelRetencao { get; set; }
        [XmlIgnore]
        public bool ResponsavelRetencaoSpecified { get; set; }
        public string ItemListaServico { get; set; }
        /// <summary>
        /// Stored as int, so a code with leading zeros loses them: 0123456 assigned as 123456 is
        /// written as 123456.
        /// </summary>
        public int CodigoCnae { get; set; }
        [XmlIgnore]
        public bool CodigoCnaeSpecified { get; set; }
        public string CodigoTributacaoMunicipio { get; set; }
        public string Discriminacao { get; set; }
        /// <summary>
        /// Always written, along with ExigibilidadeISS, so an unset value goes out as 0.
        /// </summary>
        public int CodigoMunicipio { get; set; }
        public sbyte ExigibilidadeISS { get; set; }
        /// <summary>
        /// MunicipioIncidencia is written only when MunicipioIncidenciaSpecified is true.
        /// </summary>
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
        /// Only yyyy-MM-dd is written; the time of day is dropped on write and reads back as
        /// midnight.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// Status is always written, as 0 if never set.
        /// </summary>
        public sbyte Status { get; set; }
        /// <summary>
        /// Left null, RpsSubstituido is omitted; set, it repeats the tcIdentificacaoRps shape.
        /// </summary>
        public tcIdentificacaoRps RpsSubstituido { get; set; }
        /// <summary>
        /// Written as an Id attribute on the element instead of as a child; a null Id leaves the
        /// attribute out.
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
        /// Competencia is date-only and always written, so an unset value goes out as 0001-01-01.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime Competencia { get; set; }
        public tcDadosServico Servico { get; set; }
        public tcIdentificacaoPrestador Prestador { get; set; }
        public tcDadosTomador Tomador { get; set; }
        public tcDadosIntermediario Intermediario { get; set; }
        /// <summary>
        /// RegimeEspecialTributacao is written only when RegimeEspecialTributacaoSpecified is true.
        /// </summary>
        public sbyte RegimeEspecialTributacao { get; set; }
        [XmlIgnore]
        public bool RegimeEspecialTributacaoSpecified { get; set; }
        /// <summary>
        /// OptanteSimplesNacional and IncentivoFiscal have no Specified flag, so both are always
        /// written, as 0 if never set.
        /// </summary>
        public sbyte OptanteSimplesNacional { get; set; }
        public sbyte IncentivoFiscal { get; set; }
        /// <summary>
        /// Free text that is omitted when null; any markup in it is escaped by the serializer.
        /// </summary>
        public string OutrasInformacoes { get; set; }
        /// <summary>
        /// Written as an Id attribute of InfDeclaracaoPrestacaoServico; it is omitted when null.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDeclaracaoPrestacaoServico
    {
        public tcInfDeclaracaoPrestacaoServico InfDeclaracaoPrestacaoServico { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoNfse
    {
        /// <summary>
        /// Numero, CpfCnpj and InscricaoMunicipal are each omitted when null.
        /// </summary>
        public string Numero { get; set; }
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// An int with no flag, so it is always written, as 0 if unset.
        /// </summary>
        public int CodigoMunicipio { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcInfPedidoCancelamento
    {
        public tcIdentificacaoNfse IdentificacaoNfse { get; set; }
        /// <summary>
        /// Written only with CodigoCancelamentoSpecified true. A MotivoCancelamento cast to sbyte
        /// gives the code, for example DuplicidadeNota gives 4.
        /// </summary>
        public sbyte CodigoCancelamento { get; set; }
        [XmlIgnore]
        public bool CodigoCancelamentoSpecified { get; set; }
        /// <summary>
        /// Written as an attribute of InfPedidoCancelamento; a null Id leaves it out.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcPedidoCancelamento
    {
        /// <summary>
        /// A null InfPedidoCancelamento produces an empty Pedido element.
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
    public partial class EnviarLoteRpsEnvio
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class GerarNfseEnvio
    {
        /// <summary>
        /// The root element is named GerarNfseEnvio in the ABRASF namespace, and it holds the
        /// declaration as Rps.
        /// </summary>
        public tcDeclaracaoPrestacaoServico Rps { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class ConsultarLoteRpsEnvio
    {
        /// <summary>
        /// Prestador identifies who sent the lot; a null value omits the element.
        /// </summary>
        public tcIdentificacaoPrestador Prestador { get; set; }
        /// <summary>
        /// Protocolo names the lot to query, and it is omitted when null.
        /// </summary>
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class ConsultarNfseRpsEnvio
    {
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        public tcIdentificacaoPrestador Prestador { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
        /// <summary>
        /// The root element is CancelarNfseEnvio, and the cancellation request sits under its
        /// Pedido child.
        /// </summary>
        public tcPedidoCancelamento Pedido { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class gerarNfseEnvio
    {
        /// <summary>
        /// A lower-case twin of GerarNfseEnvio. Its root element is &lt;gerarNfseEnvio&gt;, and XML
        /// names are case-sensitive, so the two classes turn the same data into different
        /// documents.
        /// </summary>
        public tcDeclaracaoPrestacaoServico Rps { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class consultarLoteRpsEnvio
    {
        /// <summary>
        /// A lower-case twin of ConsultarLoteRpsEnvio: the same children, but the root element is
        /// written as &lt;consultarLoteRpsEnvio&gt;.
        /// </summary>
        public tcIdentificacaoPrestador Prestador { get; set; }
        public string Protocolo { get; set; }
    }

}
