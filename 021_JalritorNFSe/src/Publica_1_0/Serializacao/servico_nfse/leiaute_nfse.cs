// ABRASF NFS-e layout classes (xsd.exe style) with the members this provider's code uses.
using System;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Publica_1_0.Serializacao.servico_nfse
{
    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcCpfCnpj
    {
        /// <summary>
        /// XmlSerializer writes Item under the element name chosen by ItemElementName, so one
        /// string becomes either a Cnpj or a Cpf element.
        /// </summary>
        [XmlElement("Cnpj", typeof(string))]
        [XmlElement("Cpf", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// This member is not serialized itself; it only picks Item's element name. When it is
        /// never set it stays Cnpj, the enum's first value.
        /// </summary>
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcEndereco
    {
        public string Endereco { get; set; }
        public string Numero { get; set; }
        public string Complemento { get; set; }
        public string Bairro { get; set; }
        /// <summary>
        /// CodigoMunicipio is written only when CodigoMunicipioSpecified is true; with the flag
        /// false the int is left out, even if it is non-zero.
        /// </summary>
        public int CodigoMunicipio { get; set; }
        [XmlIgnore]
        public bool CodigoMunicipioSpecified { get; set; }
        public string Uf { get; set; }
        /// <summary>
        /// Even a non-empty Cep is omitted unless CepSpecified is set to true, following
        /// XmlSerializer's Specified convention.
        /// </summary>
        public string Cep { get; set; }
        [XmlIgnore]
        public bool CepSpecified { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcContato
    {
        public string Telefone { get; set; }
        public string Email { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcIdentificacaoRps
    {
        public string Numero { get; set; }
        public string Serie { get; set; }
        /// <summary>
        /// The sbyte is serialized as a plain number and, with no Specified flag, is always
        /// written, as 0 when unset.
        /// </summary>
        public sbyte Tipo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcIdentificacaoPrestador
    {
        /// <summary>
        /// This is the same Cnpj-or-Cpf choice as in tcCpfCnpj, but the element sits directly
        /// inside the prestador element instead of inside a CpfCnpj wrapper.
        /// </summary>
        [XmlElement("Cnpj", typeof(string))]
        [XmlElement("Cpf", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// It is written as a lowercase id attribute, unlike the capitalized Id attributes of
        /// tcLoteRps and tcInfPedidoCancelamento, and is omitted when null.
        /// </summary>
        [XmlAttribute]
        public string id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcIdentificacaoTomador
    {
        /// <summary>
        /// Unlike the prestador, the tomador's document number is nested in a CpfCnpj element.
        /// </summary>
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcParcelas
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class ListaNfse
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcDadosTomador
    {
        public tcIdentificacaoTomador IdentificacaoTomador { get; set; }
        public string RazaoSocial { get; set; }
        public tcEndereco Endereco { get; set; }
        public tcContato Contato { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcDadosServico
    {
        public tcValores Valores { get; set; }
        public string ItemListaServico { get; set; }
        public string Discriminacao { get; set; }
        /// <summary>
        /// There is no Specified flag here, so CodigoMunicipio is always written, as 0 when unset.
        /// </summary>
        public int CodigoMunicipio { get; set; }
        public string InformacoesComplementares { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcLoteRps
    {
        public string NumeroLote { get; set; }
        public string Cnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// QuantidadeRps is a plain count with no link to ListaRps; for three Rps entries the
        /// caller must set 3 itself.
        /// </summary>
        public int QuantidadeRps { get; set; }
        /// <summary>
        /// The array is serialized as a ListaRps element whose children are each named Rps.
        /// </summary>
        [XmlArrayItem("Rps", IsNullable = false)]
        public tcRps[] ListaRps { get; set; }
        /// <summary>
        /// Id and versao are attributes of LoteRps, and a null value leaves the attribute out.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
        [XmlAttribute]
        public string versao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcIdentificacaoNfse
    {
        public string Numero { get; set; }
        public string Cnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// CodigoMunicipio is always written. CancelarNFSe fills it from Emi_Cod_MunicipioIBGE,
        /// alongside Cnpj, InscricaoMunicipal and Numero.
        /// </summary>
        public int CodigoMunicipio { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcInfPedidoCancelamento
    {
        public tcIdentificacaoNfse IdentificacaoNfse { get; set; }
        public string CodigoCancelamento { get; set; }
        /// <summary>
        /// CancelarNFSe sets this to C plus the invoice number and signs InfPedidoCancelamento by
        /// referencing this attribute, so the signed element is located through this value.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcPedidoCancelamento
    {
        public tcInfPedidoCancelamento InfPedidoCancelamento { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    [XmlRoot(Namespace = "http://www.publica.inf.br", IsNullable = false)]
    public partial class EnviarLoteRpsEnvio
    {
        /// <summary>
        /// XmlRoot gives EnviarLoteRpsEnvio its own element in the provider namespace, so it can be
        /// serialized as a document root.
        /// </summary>
        public tcLoteRps LoteRps { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    [XmlRoot(Namespace = "http://www.publica.inf.br", IsNullable = false)]
    public partial class ConsultarLoteRpsEnvio
    {
        /// <summary>
        /// ConsultarLoteRpsEnvio and ConsultarSituacaoLoteRpsEnvio hold identical members and
        /// differ only in their root element name.
        /// </summary>
        public tcIdentificacaoPrestador Prestador { get; set; }
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    [XmlRoot(Namespace = "http://www.publica.inf.br", IsNullable = false)]
    public partial class ConsultarSituacaoLoteRpsEnvio
    {
        public tcIdentificacaoPrestador Prestador { get; set; }
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    [XmlRoot(Namespace = "http://www.publica.inf.br", IsNullable = false)]
    public partial class ConsultarNfseRpsEnvio
    {
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        public tcIdentificacaoPrestador Prestador { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    [XmlRoot(Namespace = "http://www.publica.inf.br", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
        /// <summary>
        /// CancelarNFSe serializes this root and then looks up the nested InfPedidoCancelamento
        /// element by tag name for signing.
        /// </summary>
        public tcPedidoCancelamento Pedido { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcIdentificacaoIntermediarioServico
    {
        public string RazaoSocial { get; set; }
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcValores
    {
        /// <summary>
        /// ValorServicos and IssRetido have no Specified flag and are always written. Every other
        /// amount in this class appears only when its flag is true.
        /// </summary>
        public decimal ValorServicos { get; set; }
        public decimal ValorDeducoes { get; set; }
        /// <summary>
        /// Setting ValorDeducoes alone is not enough: with ValorDeducoesSpecified false, a
        /// deduction such as 10.50 is left out of the XML.
        /// </summary>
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
        /// <summary>
        /// The sbyte flag is written as a number and is always present, as 0 when unset.
        /// </summary>
        public sbyte IssRetido { get; set; }
        public decimal ValorIss { get; set; }
        [XmlIgnore]
        public bool ValorIssSpecified { get; set; }
        public decimal ValorIssRetido { get; set; }
        [XmlIgnore]
        public bool ValorIssRetidoSpecified { get; set; }
        public decimal OutrasRetencoes { get; set; }
        [XmlIgnore]
        public bool OutrasRetencoesSpecified { get; set; }
        /// <summary>
        /// XmlSerializer writes decimals with invariant formatting, so 1234.5 appears as 1234.5
        /// with a dot regardless of the machine's culture.
        /// </summary>
        public decimal BaseCalculo { get; set; }
        [XmlIgnore]
        public bool BaseCalculoSpecified { get; set; }
        public decimal Aliquota { get; set; }
        [XmlIgnore]
        public bool AliquotaSpecified { get; set; }
        public decimal ValorLiquidoNfse { get; set; }
        [XmlIgnore]
        public bool ValorLiquidoNfseSpecified { get; set; }
        public decimal DescontoIncondicionado { get; set; }
        [XmlIgnore]
        public bool DescontoIncondicionadoSpecified { get; set; }
        public decimal DescontoCondicionado { get; set; }
        [XmlIgnore]
        public bool DescontoCondicionadoSpecified { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.publica.inf.br")]
    public partial class tcRps
    {
        public tcInfRps InfRps { get; set; }
    }

    /// <summary>
    /// IncludeInSchema false keeps the enum out of generated schemas; it exists only to drive the
    /// Cnpj-or-Cpf element choice.
    /// </summary>
    [XmlType(Namespace = "http://www.publica.inf.br", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        /// <summary>
        /// Member names must match the XmlElement names on Item exactly. Cnpj, with value 0, is the
        /// default choice.
        /// </summary>
        Cnpj,
        Cpf
    }

}
