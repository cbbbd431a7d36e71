// Operation messages and ABRASF 2.03 documents of the provider's NotaFiscal service (wsdl.exe style, like Service_ConsultarNfse.cs),
// with the members this provider's code fills and reads. A signature the request gets when signed is kept whole on read-back (SignatureType).
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.NFSe_Services_IMA_2_03
{
    [Serializable]
    [XmlType(TypeName = "GerarNfseEnvio", AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class GerarNfseGerarNfseEnvio
    {
        /// <summary>
        /// The RPS declaration goes out as an unqualified Rps child of GerarNfseEnvio. The
        /// serializer writes no element for a null reference, so a request with Rps unset carries
        /// an empty GerarNfseEnvio.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcDeclaracaoPrestacaoServico Rps { get; set; }
    }

    [Serializable]
    [XmlType(TypeName = "GerarNfseResposta", AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class GerarNfseResponseGerarNfseResposta
    {
        /// <summary>
        /// Either of the two lists can be present in an answer. When an element is absent on read,
        /// its property stays null, so a reader has to test ListaNfse and ListaMensagemRetorno for
        /// null before walking into them.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public GerarNfseResponseGerarNfseRespostaListaNfse ListaNfse { get; set; }
        /// <summary>
        /// The ListaMensagemRetorno class has no wrapper of its own around its array. Each
        /// MensagemRetorno child of this element therefore lands straight in that class's
        /// MensagemRetorno array.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public ListaMensagemRetorno ListaMensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class GerarNfseResponseGerarNfseRespostaListaNfse
    {
        /// <summary>
        /// Holds a single CompNfse. The ConsultarLoteRps answer, by contrast, maps its ListaNfse as
        /// an array of CompNfse.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcCompNfse CompNfse { get; set; }
    }

    [Serializable]
    [XmlType(TypeName = "ConsultarLoteRpsEnvio", AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarLoteRpsConsultarLoteRpsEnvio
    {
        /// <summary>
        /// Prestador and Protocolo are written as unqualified children, in this order, ahead of the
        /// signature. Protocolo is a string and goes out exactly as set.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoPrestador Prestador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string Protocolo { get; set; }
        /// <summary>
        /// Written in the XML-DSig namespace, while its sibling elements carry no namespace. It is
        /// left out of the XML while null.
        /// </summary>
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature { get; set; }
    }

    [Serializable]
    [XmlType(TypeName = "ConsultarLoteRpsResposta", AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarLoteRpsResponseConsultarLoteRpsResposta
    {
        /// <summary>
        /// Situacao is a non-nullable sbyte. An answer without a Situacao element reads as 0, which
        /// cannot be told apart from a 0 that was sent. A value outside -128..127 makes
        /// deserialization fail.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public sbyte Situacao { get; set; }
        /// <summary>
        /// XmlArray makes ListaNfse a wrapper element with one CompNfse child per item. If the
        /// wrapper is missing from the answer, the array stays null.
        /// </summary>
        [XmlArray(Form = XmlSchemaForm.Unqualified)]
        [XmlArrayItem("CompNfse", IsNullable = false, Form = XmlSchemaForm.Unqualified)]
        public tcCompNfse[] ListaNfse { get; set; }
        /// <summary>
        /// The wire shape matches the ListaMensagemRetorno class used by the GerarNfse and
        /// CancelarNfse answers: a ListaMensagemRetorno element holding MensagemRetorno items. Here
        /// it is mapped as a bare array instead.
        /// </summary>
        [XmlArray(Form = XmlSchemaForm.Unqualified)]
        [XmlArrayItem("MensagemRetorno", IsNullable = false, Form = XmlSchemaForm.Unqualified)]
        public tcMensagemRetorno[] ListaMensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(TypeName = "ConsultarNfseRpsResposta", AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarNfsePorRpsResponseConsultarNfseRpsResposta
    {
        /// <summary>
        /// A single CompNfse, left null when the answer carries only messages.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcCompNfse CompNfse { get; set; }
        /// <summary>
        /// Mapped as a bare array, the same way as in the ConsultarLoteRps answer.
        /// </summary>
        [XmlArray(Form = XmlSchemaForm.Unqualified)]
        [XmlArrayItem("MensagemRetorno", IsNullable = false, Form = XmlSchemaForm.Unqualified)]
        public tcMensagemRetorno[] ListaMensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(TypeName = "CancelarNfseEnvio", AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class CancelarNfseCancelarNfseEnvio
    {
        /// <summary>
        /// The cancellation request, carrying its own signature beside InfPedidoCancelamento.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcPedidoCancelamento Pedido { get; set; }
    }

    [Serializable]
    [XmlType(TypeName = "CancelarNfseResposta", AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class CancelarNfseResponseCancelarNfseResposta
    {
        /// <summary>
        /// A reader reaches the cancellation time through RetCancelamento, then NfseCancelamento,
        /// then Confirmacao, then DataHora. Any link in that chain is null when its element is
        /// absent.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public CancelarNfseResponseCancelarNfseRespostaRetCancelamento RetCancelamento { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public ListaMensagemRetorno ListaMensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class CancelarNfseResponseCancelarNfseRespostaRetCancelamento
    {
        /// <summary>
        /// Null when the answer has no NfseCancelamento element.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcCancelamentoNfse NfseCancelamento { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ListaMensagemRetorno
    {
        /// <summary>
        /// XmlElement on an array writes each item as a MensagemRetorno element directly under this
        /// class's element, with no extra wrapper. On read, the array stays null when no item is
        /// present.
        /// </summary>
        [XmlElement("MensagemRetorno", Form = XmlSchemaForm.Unqualified)]
        public tcMensagemRetorno[] MensagemRetorno { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcMensagemRetorno
    {
        /// <summary>
        /// Codigo, Mensagem and Correcao are all plain strings. Each one is omitted on write when
        /// null, and is null on read when its element is absent.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string Codigo { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string Mensagem { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string Correcao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDeclaracaoPrestacaoServico
    {
        /// <summary>
        /// The declared data sits in InfDeclaracaoPrestacaoServico. The Signature below is a
        /// sibling of it, not a child.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcInfDeclaracaoPrestacaoServico InfDeclaracaoPrestacaoServico { get; set; }
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcInfDeclaracaoPrestacaoServico
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcInfRps Rps { get; set; }
        /// <summary>
        /// Competencia is a DateTime, so the serializer writes it in xs:dateTime form with the time
        /// included. An unset value goes out as DateTime.MinValue.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public DateTime Competencia { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcDadosServico Servico { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoPrestador Prestador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcDadosTomador Tomador { get; set; }
        /// <summary>
        /// RegimeEspecialTributacao is written only while RegimeEspecialTributacaoSpecified is
        /// true. For example, a value of 6 with the flag left false sends no element at all.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public sbyte RegimeEspecialTributacao { get; set; }
        /// <summary>
        /// On read, the serializer sets this flag to true when the RegimeEspecialTributacao element
        /// is present, and leaves it false otherwise.
        /// </summary>
        [XmlIgnore]
        public bool RegimeEspecialTributacaoSpecified { get; set; }
        /// <summary>
        /// OptanteSimplesNacional and IncentivoFiscal have no Specified flag, so both are always
        /// written. An unset one goes out as 0.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public sbyte OptanteSimplesNacional { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public sbyte IncentivoFiscal { get; set; }
        /// <summary>
        /// Written as an attribute on InfDeclaracaoPrestacaoServico, and only when it is non-null.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcInfRps
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        /// <summary>
        /// DataEmissao is always written; left unset, it goes out as DateTime.MinValue.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// Status is always written, as 0 when unset.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public sbyte Status { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDadosServico
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcValoresDeclaracaoServico Valores { get; set; }
        /// <summary>
        /// IssRetido is always written, as 0 when unset.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public sbyte IssRetido { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string ItemListaServico { get; set; }
        /// <summary>
        /// CodigoCnae is a non-nullable int with no Specified flag, so an unset value is written as
        /// 0.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int CodigoCnae { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string CodigoTributacaoMunicipio { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string Discriminacao { get; set; }
        /// <summary>
        /// CodigoMunicipio is always written, as 0 when unset.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int CodigoMunicipio { get; set; }
        /// <summary>
        /// ExigibilidadeISS is always written, as 0 when unset.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public sbyte ExigibilidadeISS { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int MunicipioIncidencia { get; set; }
        /// <summary>
        /// MunicipioIncidencia is written only while this flag is true. On read, the flag shows
        /// whether the element was present.
        /// </summary>
        [XmlIgnore]
        public bool MunicipioIncidenciaSpecified { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcValoresDeclaracaoServico
    {
        /// <summary>
        /// ValorServicos is always written. A decimal is written in invariant form and keeps its
        /// scale, so 100.50m goes out as "100.50" and 100m as "100".
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorServicos { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorDeducoes { get; set; }
        /// <summary>
        /// Every value below this one follows the same pattern, with its element written only while
        /// its Specified flag is true. For example, ValorDeducoes = 10m with ValorDeducoesSpecified
        /// false sends no ValorDeducoes.
        /// </summary>
        [XmlIgnore]
        public bool ValorDeducoesSpecified { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorPis { get; set; }
        [XmlIgnore]
        public bool ValorPisSpecified { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorCofins { get; set; }
        [XmlIgnore]
        public bool ValorCofinsSpecified { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorInss { get; set; }
        [XmlIgnore]
        public bool ValorInssSpecified { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorIr { get; set; }
        [XmlIgnore]
        public bool ValorIrSpecified { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorCsll { get; set; }
        [XmlIgnore]
        public bool ValorCsllSpecified { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal OutrasRetencoes { get; set; }
        [XmlIgnore]
        public bool OutrasRetencoesSpecified { get; set; }
        /// <summary>
        /// Setting ValorIss alone is not enough to send it; ValorIssSpecified must also be set to
        /// true.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorIss { get; set; }
        [XmlIgnore]
        public bool ValorIssSpecified { get; set; }
        /// <summary>
        /// Aliquota is sent only with AliquotaSpecified true. Its decimal keeps the scale it was
        /// given, so 2.00m goes out as "2.00".
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal Aliquota { get; set; }
        [XmlIgnore]
        public bool AliquotaSpecified { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal DescontoIncondicionado { get; set; }
        [XmlIgnore]
        public bool DescontoIncondicionadoSpecified { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal DescontoCondicionado { get; set; }
        [XmlIgnore]
        public bool DescontoCondicionadoSpecified { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcDadosTomador
    {
        /// <summary>
        /// Each part of the Tomador is a reference that the serializer leaves out while null.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoTomador IdentificacaoTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string RazaoSocial { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcEndereco Endereco { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcContato Contato { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoTomador
    {
        /// <summary>
        /// CpfCnpj and InscricaoMunicipal are omitted while null.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcCpfCnpj CpfCnpj { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcNfse
    {
        /// <summary>
        /// The issued note's data is in InfNfse, which is null when the element is absent.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcInfNfse InfNfse { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcCancelamentoNfse
    {
        /// <summary>
        /// Null when the answer has no Confirmacao element.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcConfirmacaoCancelamento Confirmacao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcConfirmacaoCancelamento
    {
        /// <summary>
        /// Reads as DateTime.MinValue when the answer has no DataHora element.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public DateTime DataHora { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcSubstituicaoNfse
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoOrgaoGerador
    {
        /// <summary>
        /// CodigoMunicipio is always written, as 0 when unset. Uf is omitted while null.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int CodigoMunicipio { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string Uf { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcPedidoCancelamento
    {
        /// <summary>
        /// The request data sits in InfPedidoCancelamento. The Signature next to it is written in
        /// the XML-DSig namespace, and only while it is non-null.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcInfPedidoCancelamento InfPedidoCancelamento { get; set; }
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType Signature { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcInfPedidoCancelamento
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoNfse IdentificacaoNfse { get; set; }
        /// <summary>
        /// CodigoCancelamento goes out only with CodigoCancelamentoSpecified true. For example, a
        /// code of 1 with the flag false sends no element.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public sbyte CodigoCancelamento { get; set; }
        [XmlIgnore]
        public bool CodigoCancelamentoSpecified { get; set; }
        /// <summary>
        /// An attribute of InfPedidoCancelamento, left out while null.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcIdentificacaoNfse
    {
        /// <summary>
        /// Numero is a string and is sent as given. CpfCnpj and InscricaoMunicipal are omitted
        /// while null.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string Numero { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcCpfCnpj CpfCnpj { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// CodigoMunicipio has no Specified flag, so it is always written, as 0 when unset.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int CodigoMunicipio { get; set; }
    }
}
