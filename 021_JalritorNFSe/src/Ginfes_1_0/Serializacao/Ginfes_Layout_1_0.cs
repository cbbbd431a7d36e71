// Ginfes (ABRASF 1.0, v03) layout, xsd.exe style: the request documents, the types they carry and the answer parts this provider's code reads, with the members it uses.
// A signature the request gets when signed is kept whole, so the signed document read back into these classes carries it.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Ginfes_1_0.Serializacao
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.ginfes.com.br/servico_enviar_lote_rps_envio_v03.xsd")]
    [XmlRoot(Namespace = "http://www.ginfes.com.br/servico_enviar_lote_rps_envio_v03.xsd", IsNullable = false)]
    public partial class EnviarLoteRpsEnvio
    {
        /// <summary>
        /// LoteRps itself is written in the request's namespace, while its children fall in the
        /// shared types namespace, since each member takes the namespace of the type that declares
        /// it.
        /// </summary>
        public tcLoteRps LoteRps { get; set; }
        /// <summary>
        /// On reading, only an element named Signature in the XML-signature namespace lands here; a
        /// null value writes nothing, so an unsigned request simply has no Signature element.
        /// </summary>
        [XmlAnyElement("Signature", Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public System.Xml.XmlElement Signature { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.ginfes.com.br/servico_consultar_situacao_lote_rps_envio_v03.xsd")]
    [XmlRoot(Namespace = "http://www.ginfes.com.br/servico_consultar_situacao_lote_rps_envio_v03.xsd", IsNullable = false)]
    public partial class ConsultarSituacaoLoteRpsEnvio
    {
        public tcIdentificacaoPrestador Prestador { get; set; }
        /// <summary>
        /// The protocol is kept as text and written exactly as given; a null protocol omits the
        /// element.
        /// </summary>
        public string Protocolo { get; set; }
        [XmlAnyElement("Signature", Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public System.Xml.XmlElement Signature { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.ginfes.com.br/servico_consultar_lote_rps_envio_v03.xsd")]
    [XmlRoot(Namespace = "http://www.ginfes.com.br/servico_consultar_lote_rps_envio_v03.xsd", IsNullable = false)]
    public partial class ConsultarLoteRpsEnvio
    {
        public tcIdentificacaoPrestador Prestador { get; set; }
        public string Protocolo { get; set; }
        [XmlAnyElement("Signature", Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public System.Xml.XmlElement Signature { get; set; }
        /// <summary>
        /// Written as an attribute of the root element rather than as a child element; null leaves
        /// it out.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.ginfes.com.br/servico_consultar_nfse_rps_envio_v03.xsd")]
    [XmlRoot(Namespace = "http://www.ginfes.com.br/servico_consultar_nfse_rps_envio_v03.xsd", IsNullable = false)]
    public partial class ConsultarNfseRpsEnvio
    {
        /// <summary>
        /// Elements are written in declaration order, so here IdentificacaoRps precedes Prestador;
        /// moving a property changes the element order of the document.
        /// </summary>
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        public tcIdentificacaoPrestador Prestador { get; set; }
        [XmlAnyElement("Signature", Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public System.Xml.XmlElement Signature { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.ginfes.com.br/servico_cancelar_nfse_envio_v03.xsd")]
    [XmlRoot(Namespace = "http://www.ginfes.com.br/servico_cancelar_nfse_envio_v03.xsd", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
        /// <summary>
        /// Unlike the other requests, the cancel request has no signature on its root; the
        /// signature member sits inside the Pedido instead.
        /// </summary>
        public tcPedidoCancelamento Pedido { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcLoteRps
    {
        public string NumeroLote { get; set; }
        public string Cnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// Set on its own: nothing here keeps the count equal to the length of ListaRps, and as an
        /// int it is always written, 0 if never set.
        /// </summary>
        public int QuantidadeRps { get; set; }
        /// <summary>
        /// Writes a ListaRps wrapper with one Rps child per entry; null entries are skipped rather
        /// than written as nil elements.
        /// </summary>
        [XmlArrayItem("Rps", IsNullable = false)]
        public tcRps[] ListaRps { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcRps
    {
        public tcInfRps InfRps { get; set; }
        /// <summary>
        /// Each RPS can carry its own signature element, apart from the one on the whole request.
        /// </summary>
        [XmlAnyElement("Signature", Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public System.Xml.XmlElement Signature { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcInfRps
    {
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        /// <summary>
        /// Without a DataType this goes out as a full date-time, time of day included.
        /// </summary>
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// NaturezaOperacao, OptanteSimplesNacional, IncentivadorCultural and Status have no
        /// Specified flag, so they are always written as plain numbers, 0 when never set.
        /// </summary>
        public sbyte NaturezaOperacao { get; set; }
        public sbyte RegimeEspecialTributacao { get; set; }
        /// <summary>
        /// The serializer writes RegimeEspecialTributacao only when this is true, and sets it true
        /// on reading when the element is present; left false, a value set above is dropped from
        /// the XML.
        /// </summary>
        [XmlIgnore]
        public bool RegimeEspecialTributacaoSpecified { get; set; }
        public sbyte OptanteSimplesNacional { get; set; }
        public sbyte IncentivadorCultural { get; set; }
        public sbyte Status { get; set; }
        public tcDadosServico Servico { get; set; }
        public tcIdentificacaoPrestador Prestador { get; set; }
        public tcDadosTomador Tomador { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcIdentificacaoRps
    {
        public string Numero { get; set; }
        public string Serie { get; set; }
        /// <summary>
        /// Always written as a number, 0 if never set.
        /// </summary>
        public sbyte Tipo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcDadosServico
    {
        public tcValores Valores { get; set; }
        public string ItemListaServico { get; set; }
        /// <summary>
        /// The CNAE follows the same flag rule: a code set without CodigoCnaeSpecified = true never
        /// reaches the XML.
        /// </summary>
        public int CodigoCnae { get; set; }
        [XmlIgnore]
        public bool CodigoCnaeSpecified { get; set; }
        public string CodigoTributacaoMunicipio { get; set; }
        public string Discriminacao { get; set; }
        /// <summary>
        /// Always written, so an unset municipality goes out as 0.
        /// </summary>
        public int CodigoMunicipio { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcValores
    {
        /// <summary>
        /// The only amount with no flag, so it is always written; decimals go out with a dot and
        /// keep their scale, so 10.50m is written as 10.50 and 10.5m as 10.5.
        /// </summary>
        public decimal ValorServicos { get; set; }
        public decimal ValorDeducoes { get; set; }
        [XmlIgnore]
        public bool ValorDeducoesSpecified { get; set; }
        /// <summary>
        /// Each amount from here on pairs with a Specified flag: ValorPis = 5 with
        /// ValorPisSpecified false writes no ValorPis element at all.
        /// </summary>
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
        /// Written always, as a number, unlike the flagged amounts around it.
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
        public decimal BaseCalculo { get; set; }
        [XmlIgnore]
        public bool BaseCalculoSpecified { get; set; }
        /// <summary>
        /// The rate is written as stored; no scaling happens here, so whatever form the caller puts
        /// in goes out unchanged.
        /// </summary>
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
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcIdentificacaoPrestador
    {
        public string Cnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcDadosTomador
    {
        public tcIdentificacaoTomador IdentificacaoTomador { get; set; }
        public string RazaoSocial { get; set; }
        public tcEndereco Endereco { get; set; }
        public tcContato Contato { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcIdentificacaoTomador
    {
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcCpfCnpj
    {
        /// <summary>
        /// The string goes out under the element named by ItemElementName, Cnpj or Cpf, and reading
        /// sets that field from whichever element is found.
        /// </summary>
        [XmlElement("Cnpj", typeof(string))]
        [XmlElement("Cpf", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
    }

    /// <summary>
    /// Only names the choice for tcCpfCnpj; Cnpj is the first member, so an instance whose
    /// ItemElementName is never set writes a Cnpj element.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        Cnpj,
        Cpf
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcEndereco
    {
        public string Endereco { get; set; }
        public string Numero { get; set; }
        public string Complemento { get; set; }
        public string Bairro { get; set; }
        /// <summary>
        /// Written only when CodigoMunicipioSpecified is true.
        /// </summary>
        public int CodigoMunicipio { get; set; }
        [XmlIgnore]
        public bool CodigoMunicipioSpecified { get; set; }
        public string Uf { get; set; }
        /// <summary>
        /// As an int the postal code is written as bare digits with no leading zeros, and only when
        /// CepSpecified is true.
        /// </summary>
        public int Cep { get; set; }
        [XmlIgnore]
        public bool CepSpecified { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcContato
    {
        public string Telefone { get; set; }
        public string Email { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcPedidoCancelamento
    {
        public tcInfPedidoCancelamento InfPedidoCancelamento { get; set; }
        /// <summary>
        /// Here the signature sits beside InfPedidoCancelamento, one level below the request root.
        /// </summary>
        [XmlAnyElement("Signature", Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public System.Xml.XmlElement Signature { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcInfPedidoCancelamento
    {
        public tcIdentificacaoNfse IdentificacaoNfse { get; set; }
        public string CodigoCancelamento { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcIdentificacaoNfse
    {
        public string Numero { get; set; }
        public string Cnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// Always written, 0 if never set.
        /// </summary>
        public int CodigoMunicipio { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.ginfes.com.br/servico_consultar_lote_rps_resposta_v03.xsd")]
    public partial class ConsultarLoteRpsRespostaListaNfse
    {
        /// <summary>
        /// Each CompNfse is read as a direct child with no wrapping element, one array entry per
        /// element.
        /// </summary>
        [XmlElement("CompNfse")]
        public tcCompNfse[] CompNfse { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.ginfes.com.br/servico_consultar_nfse_resposta_v03.xsd")]
    public partial class ConsultarNfseRespostaListaNfse
    {
        /// <summary>
        /// Same flat reading as the lot answer, for the NFS-e query answer.
        /// </summary>
        [XmlElement("CompNfse")]
        public tcCompNfse[] CompNfse { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcCompNfse
    {
        public tcNfse Nfse { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcNfse
    {
        public tcInfNfse InfNfse { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcInfNfse
    {
        /// <summary>
        /// Number and verification code are kept as text, so leading zeros in the answer survive.
        /// </summary>
        public string Numero { get; set; }
        public string CodigoVerificacao { get; set; }
        public string OutrasInformacoes { get; set; }
        public tcDadosServico Servico { get; set; }
        public tcDadosTomador TomadorServico { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcCancelamentoNfse
    {
        public tcConfirmacaoCancelamento Confirmacao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcConfirmacaoCancelamento
    {
        public tcInfConfirmacaoCancelamento InfConfirmacaoCancelamento { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public partial class tcInfConfirmacaoCancelamento
    {
        /// <summary>
        /// Reads true from "true" or "1" and false from "false" or "0"; any other text fails the
        /// read.
        /// </summary>
        public bool Sucesso { get; set; }
        /// <summary>
        /// Read as a full date-time, time of day included.
        /// </summary>
        public DateTime DataHora { get; set; }
    }
}
