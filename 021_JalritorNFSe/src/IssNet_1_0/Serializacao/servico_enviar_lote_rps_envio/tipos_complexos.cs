// ISS.net 1.0 (ABRASF 1.0) layout, xsd.exe style: servico_enviar_lote_rps_envio.xsd and the types it carries, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio
{
    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcLoteRps
    {
        /// <summary>
        /// NumeroLote is a string, so it is written exactly as given, and a null value leaves the
        /// element out.
        /// </summary>
        public string NumeroLote { get; set; }
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// Always written, 0 included. Nothing here ties it to ListaRps.Length, so it holds
        /// whatever count the caller sets.
        /// </summary>
        public int QuantidadeRps { get; set; }
        /// <summary>
        /// Written as one ListaRps element that wraps one Rps element per array entry.
        /// </summary>
        [XmlArrayItem("Rps", IsNullable = false)]
        public tcRps[] ListaRps { get; set; }
        /// <summary>
        /// This is a lower-case id attribute, unlike the Id attribute of the 2.04 layout; null
        /// leaves the attribute out.
        /// </summary>
        [XmlAttribute]
        public string id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcRps
    {
        public tcInfRps InfRps { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcInfRps
    {
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        /// <summary>
        /// With no DataType, the serializer writes a full date and time, and for a local DateTime
        /// the offset as well. The 2.04 layout, by contrast, sends a date-only value.
        /// </summary>
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// These sbyte codes have no Specified partner, so they are always written as plain
        /// numbers, 0 when never set.
        /// </summary>
        public sbyte NaturezaOperacao { get; set; }
        public sbyte RegimeEspecialTributacao { get; set; }
        /// <summary>
        /// Specified flags start false, so RegimeEspecialTributacao is omitted until the caller
        /// sets this to true. Every XmlIgnore'd ...Specified member below gates its value the same
        /// way.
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
        public string id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcIdentificacaoRps
    {
        public string Numero { get; set; }
        public string Serie { get; set; }
        public sbyte Tipo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcDadosServico
    {
        public tcValores Valores { get; set; }
        public string ItemListaServico { get; set; }
        /// <summary>
        /// CodigoCnae is sent only when CodigoCnaeSpecified is true. With the flag set and no code
        /// assigned, 0 is written.
        /// </summary>
        public int CodigoCnae { get; set; }
        [XmlIgnore]
        public bool CodigoCnaeSpecified { get; set; }
        public string CodigoTributacaoMunicipio { get; set; }
        public string Discriminacao { get; set; }
        /// <summary>
        /// This int has no Specified partner, so it is always written, even as 0 when left unset.
        /// </summary>
        public int MunicipioPrestacaoServico { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcValores
    {
        /// <summary>
        /// Decimals are written in invariant culture and keep their scale, so 1500.50m goes out as
        /// "1500.50". ValorServicos has no flag and always appears.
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
        /// <summary>
        /// IssRetido has no flag and is always written, 0 if never assigned.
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
        /// BaseCalculo, Aliquota and ValorLiquidoNfse appear only when their flags are set. A
        /// caller that fills the value but not the flag sends nothing for it.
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
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcIdentificacaoPrestador
    {
        /// <summary>
        /// This has the same shape as tcIdentificacaoTomador but is a separate type, since each
        /// maps to its own named complex type.
        /// </summary>
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcDadosTomador
    {
        public tcIdentificacaoTomador IdentificacaoTomador { get; set; }
        public string RazaoSocial { get; set; }
        public tcEndereco Endereco { get; set; }
        public tcContato Contato { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcIdentificacaoTomador
    {
        public tcCpfCnpj CpfCnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcCpfCnpj
    {
        /// <summary>
        /// ItemElementName chooses the element: Cnpj writes the string as &lt;Cnpj&gt;, and CPF
        /// writes it as &lt;Cpf&gt;.
        /// </summary>
        [XmlElement("Cnpj", typeof(string))]
        [XmlElement("Cpf", typeof(string))]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// Defaults to Cnpj, value 0, when never assigned.
        /// </summary>
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        /// <summary>
        /// This choice enum is declared again in each namespace. A tcCpfCnpj here takes this
        /// namespace's ItemChoiceType, not the one from the situation-query types.
        /// </summary>
        Cnpj,
        // The code names it CPF; the element it stands for is Cpf.
        [XmlEnum("Cpf")]
        CPF
    }

    [Serializable]
    [XmlType(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public partial class tcContato
    {
        /// <summary>
        /// Both fields are optional strings, and null leaves the element out. The 2.04 layout
        /// carries the same data as a choice array instead.
        /// </summary>
        public string Telefone { get; set; }
        public string Email { get; set; }
    }
}
