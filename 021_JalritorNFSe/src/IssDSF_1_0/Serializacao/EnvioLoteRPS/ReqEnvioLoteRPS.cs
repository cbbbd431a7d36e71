// DSF layout (ReqEnvioLoteRPS and its types), xsd.exe style, with the members this provider's code fills.
// The root's Cabecalho and Lote, and every element below them, are unqualified.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssDSF_1_0.Serializacao.EnvioLoteRPS
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://localhost:8080/WsNFe2/lote")]
    [XmlRoot(Namespace = "http://localhost:8080/WsNFe2/lote", IsNullable = false)]
    public partial class ReqEnvioLoteRPS
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public ReqEnvioLoteRPSCabecalho Cabecalho { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tpLote Lote { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public partial class tpLote
    {
        /// <summary>
        /// Each tpRPS becomes an RPS element repeated directly under Lote with no wrapper, whereas
        /// Deducoes and Itens below get wrapper elements.
        /// </summary>
        [XmlElement("RPS", Form = XmlSchemaForm.Unqualified)]
        public tpRPS[] RPS { get; set; }
        /// <summary>
        /// Written as an attribute of Lote, not as a child element.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public partial class tpRPS
    {
        /// <summary>
        /// A plain text element; nothing in this class computes its value.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string Assinatura { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string InscricaoMunicipalPrestador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string RazaoSocialPrestador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string TipoRPS { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string SerieRPS { get; set; }
        /// <summary>
        /// Written as plain digits, so leading zeros are not kept.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public long NumeroRPS { get; set; }
        /// <summary>
        /// With no DataType set, the serializer writes a full date and time, not a date alone.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public DateTime DataEmissaoRPS { get; set; }
        /// <summary>
        /// Enum members are written by name, so this is N or C.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tpSituacaoRPS SituacaoRPS { get; set; }
        /// <summary>
        /// A byte, so only 0 to 255 can be sent.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public byte SeriePrestacao { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string InscricaoMunicipalTomador { get; set; }
        /// <summary>
        /// Text, so a CPF or CNPJ keeps its leading zeros.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string CPFCNPJTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string RazaoSocialTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string TipoLogradouroTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string LogradouroTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string NumeroEnderecoTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string ComplementoEnderecoTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string TipoBairroTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string BairroTomador { get; set; }
        /// <summary>
        /// City codes here and in MunicipioPrestacao are unsigned ints written as digits.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public uint CidadeTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string CidadeTomadorDescricao { get; set; }
        /// <summary>
        /// As an int, the postal code is written without leading zeros: 01310100 is sent as
        /// 1310100.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public int CEPTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string EmailTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string CodigoAtividade { get; set; }
        /// <summary>
        /// Decimals are written with a point and with the scale the value carries, so 5.00m goes
        /// out as 5.00 and 5m as 5.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal AliquotaAtividade { get; set; }
        /// <summary>
        /// Sent as the letter A or R, by member name.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tpTipoRecolhimento TipoRecolhimento { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public uint MunicipioPrestacao { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string MunicipioPrestacaoDescricao { get; set; }
        /// <summary>
        /// Operacao and Tributacao are sent as the single letters declared in their enums.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tpOperacao Operacao { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tpTributacao Tributacao { get; set; }
        /// <summary>
        /// The tax values and rates below are independent decimals; nothing here derives a value
        /// from a rate.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorPIS { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorCOFINS { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorINSS { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorIR { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorCSLL { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal AliquotaPIS { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal AliquotaCOFINS { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal AliquotaINSS { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal AliquotaIR { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal AliquotaCSLL { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string DescricaoRPS { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string DDDPrestador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string TelefonePrestador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string DDDTomador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string TelefoneTomador { get; set; }
        /// <summary>
        /// Written as a Deducoes wrapper with one Deducao element per entry; with IsNullable false,
        /// a null entry gets no nil element.
        /// </summary>
        [XmlArray(Form = XmlSchemaForm.Unqualified)]
        [XmlArrayItem("Deducao", IsNullable = false, Form = XmlSchemaForm.Unqualified)]
        public tpDeducoes[] Deducoes { get; set; }
        /// <summary>
        /// Same pattern: an Itens wrapper with one Item element per entry.
        /// </summary>
        [XmlArray(Form = XmlSchemaForm.Unqualified)]
        [XmlArrayItem("Item", IsNullable = false, Form = XmlSchemaForm.Unqualified)]
        public tpItens[] Itens { get; set; }
        /// <summary>
        /// Each RPS carries its own Id attribute, apart from Lote's.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }

        /// <summary>
        /// Every new tpRPS starts with these type and series texts, which are sent unless the
        /// caller replaces them.
        /// </summary>
        public tpRPS()
        {
            TipoRPS = "RPS";
            SerieRPS = "NF";
        }
    }

    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public partial class tpItens
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string DiscriminacaoServico { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal Quantidade { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorUnitario { get; set; }
        /// <summary>
        /// Not derived from Quantidade and ValorUnitario here: 2 × 50.00 sends 100.00 only if the
        /// caller sets it.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorTotal { get; set; }
        /// <summary>
        /// S or N, written by member name.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tpItemTributavel Tributavel { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public partial class tpDeducoes
    {
        /// <summary>
        /// DeducaoPor names which of PercentualDeduzir or ValorDeduzir is meant; this class neither
        /// clears nor checks the other.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tpDeducaoPor DeducaoPor { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tpTipoDeducao TipoDeducao { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal PercentualDeduzir { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public decimal ValorDeduzir { get; set; }
    }

    /// <summary>
    /// XmlSerializer writes each member's name as the element text unless an XmlEnum gives another.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public enum tpSituacaoRPS
    {
        N,
        C
    }

    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public enum tpTipoRecolhimento
    {
        A,
        R
    }

    /// <summary>
    /// Sent as one of these five letters, by name.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public enum tpOperacao
    {
        A,
        B,
        C,
        D,
        J
    }

    /// <summary>
    /// The letters are sent as declared; an int cast to this enum that matches no member makes
    /// serialization throw.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public enum tpTributacao
    {
        C,
        E,
        F,
        K,
        N,
        T,
        G,
        H,
        M
    }

    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public enum tpItemTributavel
    {
        S,
        N
    }

    /// <summary>
    /// Written as the words Percentual or Valor.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public enum tpDeducaoPor
    {
        Percentual,
        Valor
    }

    /// <summary>
    /// XmlEnum supplies the text sent, spaces included: DespesascomMateriais goes out as "Despesas
    /// com Materiais".
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public enum tpTipoDeducao
    {
        [XmlEnum("Despesas com Materiais")]
        DespesascomMateriais,
        [XmlEnum("Despesas com Subempreitada")]
        DespesascomSubempreitada,
        [XmlEnum("Despesas com Mercadorias")]
        DespesascomMercadorias,
        [XmlEnum("Servicos de Veiculacao e Divulgacao")]
        ServicosdeVeiculacaoeDivulgacao,
        [XmlEnum("Mapa de Const Civil")]
        MapadeConstCivil,
        /// <summary>
        /// Servicos has no XmlEnum, so its member name is sent as is.
        /// </summary>
        Servicos
    }
}
