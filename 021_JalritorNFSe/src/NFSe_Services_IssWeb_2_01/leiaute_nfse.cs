// ABRASF NFS-e layout classes (xsd.exe style) with the members this provider's code uses.
using System;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.NFSe_Services_IssWeb_2_01
{
    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcCpfCnpj
    {
        /// <summary>
        /// Each non-null string is written as its own element, and a null one is left out. Nothing
        /// in this class stops both Cnpj and Cpf, or neither, from being set.
        /// </summary>
        public string Cnpj { get; set; }
        public string Cpf { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcEndereco
    {
        /// <summary>
        /// The address parts are strings that are omitted from the XML when null. Only the
        /// municipality code needs a presence flag, because it is a value type.
        /// </summary>
        public string Endereco { get; set; }
        public string Numero { get; set; }
        public string Complemento { get; set; }
        public string Bairro { get; set; }
        /// <summary>
        /// CodigoMunicipio is an int and is written only when CodigoMunicipioSpecified is true, so
        /// setting the code alone leaves it out of the XML. When reading, the serializer sets the
        /// flag if the element was present, so a 0 with the flag false means the element was
        /// absent.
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
        /// Numero and Serie are strings and are skipped when null. Tipo is an sbyte with no
        /// Specified flag, so it is written even when left at 0, and its range is -128 to 127.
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
        /// This has the same shape as the taker and intermediary identifications, but it is a
        /// separate type, so an instance of one cannot be assigned where another is expected.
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
    public partial class tcIdentificacaoIntermediario
    {
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcInfNfse
    {
        /// <summary>
        /// DataEmissao has no date DataType here, so it is read and written as a full xs:dateTime
        /// with a time of day. Id is written as an attribute of the InfNfse element, not as a child
        /// element.
        /// </summary>
        public string Numero { get; set; }
        public string CodigoVerificacao { get; set; }
        public DateTime DataEmissao { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcNfse
    {
        /// <summary>
        /// versao goes out as an attribute on the Nfse element. The invoice data itself sits in the
        /// InfNfse child.
        /// </summary>
        public tcInfNfse InfNfse { get; set; }
        [XmlAttribute]
        public string versao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcCompNfse
    {
        /// <summary>
        /// This wrapper carries only the Nfse element, and the lists further down hold arrays of
        /// it.
        /// </summary>
        public tcNfse Nfse { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ListaMensagemRetorno
    {
        /// <summary>
        /// The XmlElement name flattens the array: each entry becomes a MensagemRetorno element
        /// directly under ListaMensagemRetorno, with no extra wrapper element around the items.
        /// </summary>
        [XmlElement("MensagemRetorno")]
        public tcMensagemRetorno[] MensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcMensagemRetornoLote
    {
        /// <summary>
        /// This differs from tcMensagemRetorno in that each message names the RPS it concerns
        /// through IdentificacaoRps and has no Correcao text.
        /// </summary>
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        public string Codigo { get; set; }
        public string Mensagem { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ConsultarNfseServicoTomadoEnvioPeriodoEmissao
    {
        /// <summary>
        /// DataType date writes only the calendar date as yyyy-MM-dd, so the DateTime's time of day
        /// is dropped on output and reads back as midnight.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime DataInicial { get; set; }
        [XmlElement(DataType = "date")]
        public DateTime DataFinal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ConsultarNfseFaixaRespostaListaNfse
    {
        /// <summary>
        /// The CompNfse entries repeat directly under this list element. A reply with many invoices
        /// arrives as one array entry per CompNfse.
        /// </summary>
        [XmlElement("CompNfse")]
        public tcCompNfse[] CompNfse { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class ConsultarNfseFaixaEnvio
    {
        /// <summary>
        /// Pagina is an int with no presence flag, so a request built without setting it still
        /// sends page 0.
        /// </summary>
        public tcIdentificacaoPrestador Prestador { get; set; }
        public int Pagina { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ListaMensagemRetornoLote
    {
        /// <summary>
        /// This is a flattened list like ListaMensagemRetorno, but its items are
        /// tcMensagemRetornoLote, which carry the RPS identification.
        /// </summary>
        [XmlElement("MensagemRetorno")]
        public tcMensagemRetornoLote[] MensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class EnviarLoteRpsSincronoResposta
    {
        public string NumeroLote { get; set; }
        /// <summary>
        /// DataRecebimento is read and written as a full xs:dateTime. A caller reading a reply
        /// checks DataRecebimentoSpecified, because without the element the value stays at
        /// DateTime.MinValue.
        /// </summary>
        public DateTime DataRecebimento { get; set; }
        [XmlIgnore]
        public bool DataRecebimentoSpecified { get; set; }
        public string Protocolo { get; set; }
        /// <summary>
        /// Item holds one of three reply shapes, and the element name picks its type. Readers test
        /// it with `is ListaNfse`, `is ListaMensagemRetorno` or `is ListaMensagemRetornoLote`.
        /// Serializing an object of any other type makes XmlSerializer throw
        /// InvalidOperationException.
        /// </summary>
        [XmlElement("ListaNfse", typeof(ListaNfse))]
        [XmlElement("ListaMensagemRetorno", typeof(ListaMensagemRetorno))]
        [XmlElement("ListaMensagemRetornoLote", typeof(ListaMensagemRetornoLote))]
        public object Item { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ListaNfse
    {
        /// <summary>
        /// The CompNfse items repeat without a wrapper. This is the same layout as
        /// ConsultarNfseFaixaRespostaListaNfse but a different type, so the two cannot be swapped.
        /// </summary>
        [XmlElement("CompNfse")]
        public tcCompNfse[] CompNfse { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDadosIntermediario
    {
        public string RazaoSocial { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDadosTomador
    {
        /// <summary>
        /// Each part is a reference and is left out when null, so a taker can be sent with only the
        /// parts that are filled.
        /// </summary>
        public tcIdentificacaoTomador IdentificacaoTomador { get; set; }
        public string RazaoSocial { get; set; }
        public tcEndereco Endereco { get; set; }
        public tcContato Contato { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcValoresDeclaracaoServico
    {
        /// <summary>
        /// ValorServicos has no flag and is always sent. Each other amount is written only when its
        /// Specified flag is true. For example, ValorIss = 12.50m with ValorIssSpecified left false
        /// sends no ValorIss element at all.
        /// </summary>
        public decimal ValorServicos { get; set; }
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
        /// The rate is written exactly as stored, with no scaling. XmlSerializer formats decimals
        /// through XmlConvert with a '.' separator, so 2.5m goes out as 2.5 whatever the machine's
        /// culture.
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
        /// IssRetido has no presence flag, so it is written even at 0. ResponsavelRetencao below is
        /// written only when its flag is set.
        /// </summary>
        public sbyte IssRetido { get; set; }
        public sbyte ResponsavelRetencao { get; set; }
        [XmlIgnore]
        public bool ResponsavelRetencaoSpecified { get; set; }
        public string ItemListaServico { get; set; }
        /// <summary>
        /// The CNAE code is an int and needs CodigoCnaeSpecified set to true to be written.
        /// </summary>
        public int CodigoCnae { get; set; }
        [XmlIgnore]
        public bool CodigoCnaeSpecified { get; set; }
        public string CodigoTributacaoMunicipio { get; set; }
        public string Discriminacao { get; set; }
        /// <summary>
        /// CodigoMunicipio has no flag, so it is written even at 0, while MunicipioIncidencia below
        /// is sent only when MunicipioIncidenciaSpecified is true.
        /// </summary>
        public int CodigoMunicipio { get; set; }
        /// <summary>
        /// This sbyte has no flag, so it is written even at 0.
        /// </summary>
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
        /// Unlike tcInfNfse.DataEmissao, this emission date is date-only, so any time of day on the
        /// value is not sent.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// Status is an sbyte written even at 0, because it has no presence flag.
        /// </summary>
        public sbyte Status { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcInfDeclaracaoPrestacaoServico
    {
        public tcInfRps Rps { get; set; }
        /// <summary>
        /// Competencia is sent as a date only. The time part of the DateTime is dropped.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime Competencia { get; set; }
        public tcDadosServico Servico { get; set; }
        public tcIdentificacaoPrestador Prestador { get; set; }
        public tcDadosTomador Tomador { get; set; }
        public tcDadosIntermediario Intermediario { get; set; }
        /// <summary>
        /// RegimeEspecialTributacao is sent only when its Specified flag is true.
        /// OptanteSimplesNacional and IncentivoFiscal below have no flag and are written even at 0.
        /// </summary>
        public sbyte RegimeEspecialTributacao { get; set; }
        [XmlIgnore]
        public bool RegimeEspecialTributacaoSpecified { get; set; }
        public sbyte OptanteSimplesNacional { get; set; }
        public sbyte IncentivoFiscal { get; set; }
        /// <summary>
        /// Id is written as an attribute of InfDeclaracaoPrestacaoServico rather than as a child
        /// element.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDeclaracaoPrestacaoServico
    {
        public tcInfDeclaracaoPrestacaoServico InfDeclaracaoPrestacaoServico { get; set; }
        /// <summary>
        /// Signature is written in the XML-DSig namespace even though this class is in the ABRASF
        /// namespace. It sits as a sibling after InfDeclaracaoPrestacaoServico and is omitted when
        /// null.
        /// </summary>
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcLoteRps
    {
        public string NumeroLote { get; set; }
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// QuantidadeRps is not derived from ListaRps. A caller sending three entries in ListaRps
        /// sets it to 3 itself.
        /// </summary>
        public int QuantidadeRps { get; set; }
        /// <summary>
        /// XmlArrayItem writes a ListaRps wrapper element with one Rps child per array entry.
        /// </summary>
        [XmlArrayItem("Rps", IsNullable = false)]
        public tcDeclaracaoPrestacaoServico[] ListaRps { get; set; }
        /// <summary>
        /// Id and versao below are attributes of the LoteRps element.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
        [XmlAttribute]
        public string versao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoNfse
    {
        public string Numero { get; set; }
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// This municipality code has no presence flag, so it is written even at 0.
        /// </summary>
        public int CodigoMunicipio { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcInfPedidoCancelamento
    {
        public tcIdentificacaoNfse IdentificacaoNfse { get; set; }
        /// <summary>
        /// CodigoCancelamento is written only when CodigoCancelamentoSpecified is true.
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
        /// The cancellation request and its XML-DSig Signature are siblings inside Pedido.
        /// </summary>
        public tcInfPedidoCancelamento InfPedidoCancelamento { get; set; }
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcCancelamentoNfse
    {
        /// <summary>
        /// The returned cancellation carries only a Signature element in the XML-DSig namespace.
        /// </summary>
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcMensagemRetorno
    {
        /// <summary>
        /// Each field reads as null when the reply leaves out that element, so Correcao in
        /// particular can be null.
        /// </summary>
        public string Codigo { get; set; }
        public string Mensagem { get; set; }
        public string Correcao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class EnviarLoteRpsSincronoEnvio
    {
        /// <summary>
        /// As the root element, this puts LoteRps and a sibling XML-DSig Signature directly under
        /// EnviarLoteRpsSincronoEnvio.
        /// </summary>
        public tcLoteRps LoteRps { get; set; }
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class GerarNfseEnvio
    {
        /// <summary>
        /// The root holds a single Rps declaration, in contrast to the array sent in
        /// tcLoteRps.ListaRps.
        /// </summary>
        public tcDeclaracaoPrestacaoServico Rps { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class ConsultarLoteRpsEnvio
    {
        public tcIdentificacaoPrestador Prestador { get; set; }
        /// <summary>
        /// Protocolo is a plain string sent beside the provider identification.
        /// </summary>
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
        public tcPedidoCancelamento Pedido { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class GerarNfseResposta
    {
        /// <summary>
        /// Both lists are independent properties, so a reply can fill either, both or neither.
        /// Readers check each one for null.
        /// </summary>
        public ListaNfse ListaNfse { get; set; }
        public ListaMensagemRetorno ListaMensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class CancelarNfseResposta
    {
        public tcRetCancelamentoNfse RetCancelamento { get; set; }
        public ListaMensagemRetorno ListaMensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcRetCancelamentoNfse
    {
        public tcCancelamentoNfse NfseCancelamento { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ConsultarLoteRpsResposta
    {
        /// <summary>
        /// Situacao has no presence flag, so when a reply lacks the element it reads as 0.
        /// </summary>
        public sbyte Situacao { get; set; }
        public ListaNfse ListaNfse { get; set; }
        public ListaMensagemRetorno ListaMensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class SubstituirNfseEnvio
    {
        public tcSubstituirNfse SubstituicaoNfse { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcSubstituirNfse
    {
        /// <summary>
        /// A substitution sends a cancellation request and a new RPS declaration together, under
        /// one Id attribute.
        /// </summary>
        public tcPedidoCancelamento Pedido { get; set; }
        public tcDeclaracaoPrestacaoServico Rps { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class SubstituirNfseResposta
    {
        public tcRetSubstituicao RetSubstituicao { get; set; }
        public ListaMensagemRetorno ListaMensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcRetSubstituicao
    {
        /// <summary>
        /// Both the replaced and the replacing invoice come back in one reply. Either can be null
        /// if its element is absent.
        /// </summary>
        public tcCompNfse NfseSubstituida { get; set; }
        public tcCompNfse NfseSubstituidora { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ConsultarNfseServicoTomadoEnvio
    {
        /// <summary>
        /// Each filter is a reference and is left out when null, so a query sends only the filters
        /// that are set. Pagina below is written even at 0.
        /// </summary>
        public tcIdentificacaoPrestador Prestador { get; set; }
        public string NumeroNfse { get; set; }
        public ConsultarNfseServicoTomadoEnvioPeriodoEmissao PeriodoEmissao { get; set; }
        public ConsultarNfseServicoTomadoEnvioPeriodoCompetencia PeriodoCompetencia { get; set; }
        public tcIdentificacaoTomador Tomador { get; set; }
        public tcIdentificacaoIntermediario Intermediario { get; set; }
        public int Pagina { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ConsultarNfseFaixaResposta
    {
        /// <summary>
        /// The invoice list and the message list are separate properties, and either can be null.
        /// </summary>
        public ConsultarNfseFaixaRespostaListaNfse ListaNfse { get; set; }
        public ListaMensagemRetorno ListaMensagemRetorno { get; set; }
    }

}
