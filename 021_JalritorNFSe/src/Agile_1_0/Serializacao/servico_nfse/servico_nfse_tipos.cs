// Agili NFS-e 1.00 layout, xsd.exe style: the request documents and types this provider's code fills,
// with those members only; the types its other layout classes only name are declared without members.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    [XmlRoot(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd", IsNullable = false)]
    public partial class GerarNfseEnvio
    {
        /// <summary>
        /// The root is an anonymous type whose XmlRoot has no ElementName, so it is written as
        /// &lt;GerarNfseEnvio&gt; in the Agili namespace. Every request root here starts with
        /// UnidadeGestora, which is omitted when null.
        /// </summary>
        public string UnidadeGestora { get; set; }
        /// <summary>
        /// The whole service declaration travels as the single payload of the issuing request.
        /// </summary>
        public tcDeclaracaoPrestacaoServico DeclaracaoPrestacaoServico { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    [XmlRoot(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
        public string UnidadeGestora { get; set; }
        /// <summary>
        /// Cancellation carries the managing unit and the cancellation request.
        /// </summary>
        public tcPedidoCancelamento PedidoCancelamento { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    [XmlRoot(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd", IsNullable = false)]
    public partial class ConsultarNfseRpsEnvio
    {
        public string UnidadeGestora { get; set; }
        /// <summary>
        /// The queries name the provider through IdentificacaoPrestador rather than Prestador.
        /// </summary>
        public tcIdentificacaoPrestador IdentificacaoPrestador { get; set; }
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        /// <summary>
        /// In this layout the version is a child element, not an attribute.
        /// </summary>
        public string Versao { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    [XmlRoot(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd", IsNullable = false)]
    public partial class ConsultarNfseFaixaEnvio
    {
        public string UnidadeGestora { get; set; }
        public tcIdentificacaoPrestador IdentificacaoPrestador { get; set; }
        /// <summary>
        /// The range ends are sent as text, exactly as given.
        /// </summary>
        public string NumeroNfseInicial { get; set; }
        public string NumeroNfseFinal { get; set; }
        public string Versao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcCpfCnpj
    {
        /// <summary>
        /// Same choice as in the other layouts: ItemElementName picks &lt;Cnpj&gt; or &lt;Cpf&gt;
        /// for Item.
        /// </summary>
        [XmlElement("Cnpj", typeof(string))]
        [XmlElement("Cpf", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
    }

    /// <summary>
    /// Its member names must match the XmlElement names on Item. Cnpj is the default.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        Cnpj,
        Cpf
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcIdentificacaoPrestador
    {
        /// <summary>
        /// Item is written under the tag ChaveDigital. When it is null no ChaveDigital element
        /// appears, and CpfCnpj and InscricaoMunicipal follow as usual.
        /// </summary>
        [XmlElement("ChaveDigital")]
        public string Item { get; set; }
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcIdentificacaoRps
    {
        /// <summary>
        /// Items and ItemsElementName are parallel arrays: entry i of the second names the tag for
        /// entry i of the first. For example, Items {"12","A","1"} with {Numero, Serie, Tipo}
        /// writes
        /// &lt;Numero&gt;12&lt;/Numero&gt;&lt;Serie&gt;A&lt;/Serie&gt;&lt;Tipo&gt;1&lt;/Tipo&gt;,
        /// in array order.
        /// </summary>
        [XmlElement("Numero", typeof(string))]
        [XmlElement("Serie", typeof(string))]
        [XmlElement("Tipo", typeof(string))]
        [XmlChoiceIdentifier("ItemsElementName")]
        public string[] Items { get; set; }
        [XmlIgnore]
        public ItemsChoiceType3[] ItemsElementName { get; set; }
    }

    /// <summary>
    /// Member names double as the tags Numero, Serie and Tipo, so their spelling must stay
    /// identical.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd", IncludeInSchema = false)]
    public enum ItemsChoiceType3
    {
        Numero,
        Serie,
        Tipo
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcRps
    {
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        /// <summary>
        /// No DataType is given, so the issue date is written as a full xs:dateTime.
        /// </summary>
        public DateTime DataEmissao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcIdentificacaoTomador
    {
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcDadosTomador
    {
        public tcIdentificacaoTomador IdentificacaoTomador { get; set; }
        public string RazaoSocial { get; set; }
        public string InscricaoEstadual { get; set; }
        /// <summary>
        /// No flag, so LocalEndereco is always written, as 0 when unset.
        /// </summary>
        public sbyte LocalEndereco { get; set; }
        /// <summary>
        /// The property is named Item but is written as &lt;Endereco&gt;.
        /// </summary>
        [XmlElement("Endereco")]
        public tcEndereco Item { get; set; }
        public tcContato Contato { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcEndereco
    {
        public string TipoLogradouro { get; set; }
        public string Logradouro { get; set; }
        public string Numero { get; set; }
        public string Complemento { get; set; }
        public string Bairro { get; set; }
        /// <summary>
        /// The municipality is a nested block with an IBGE code and a description, not a bare
        /// number.
        /// </summary>
        public tcIdentificacaoMunicipio Municipio { get; set; }
        public tcIdentificacaoPais Pais { get; set; }
        /// <summary>
        /// Cep is text, so it is written exactly as given and omitted when null.
        /// </summary>
        public string Cep { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcIdentificacaoMunicipio
    {
        /// <summary>
        /// Held as text, so it is sent exactly as given.
        /// </summary>
        public string CodigoMunicipioIBGE { get; set; }
        public string Descricao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcIdentificacaoPais
    {
        public string CodigoPaisBacen { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcContato
    {
        public string Telefone { get; set; }
        public string Email { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcIdentificacaoNfse
    {
        public tcIdentificacaoPrestador IdentificacaoPrestador { get; set; }
        public string Numero { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcExigibilidadeISSQN
    {
        /// <summary>
        /// Each of these code wrappers writes a single &lt;Codigo&gt; child.
        /// </summary>
        public string Codigo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcResponsavelISSQN
    {
        public string Codigo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcRegimeEspecialTributacao
    {
        public string Codigo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcIdentificacaoMunicipioIncidencia
    {
        /// <summary>
        /// The municipality of incidence carries only its IBGE code, as text.
        /// </summary>
        public string CodigoMunicipioIBGE { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class ListaMensagemRetorno
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcCampoCorrigidoCartaCorrecao
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcDadosIntermediario
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcDadosMaterialUsado
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcDadosPrestador
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcDadosProfissionalParceiro
    {
    }

    [Serializable]
    [XmlType(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public partial class tcIdentificacaoOrgaoGerador
    {
    }
}
