// Layout classes of the official EFD-Reinf retornoTotalizadorContribuinte schema (v1_05_01), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorContribuinte
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v1_05_01")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v1_05_01", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// The root and all its children are bound to the evtTotalContrib namespace. A Reinf root
        /// in any other namespace fails to deserialize.
        /// </summary>
        public ReinfEvtTotalContrib evtTotalContrib { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v1_05_01")]
    public partial class ReinfEvtTotalContrib
    {
        /// <summary>
        /// infoRecEv uses the named type TDadosProcessamentoEvento, while the other two sections
        /// use anonymous types. Each section is null when its element is absent.
        /// </summary>
        public TDadosProcessamentoEvento infoRecEv { get; set; }
        public ReinfEvtTotalContribInfoTotalContrib infoTotalContrib { get; set; }
        public ReinfEvtTotalContribIdeRecRetorno ideRecRetorno { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v1_05_01")]
    public partial class ReinfEvtTotalContribIdeRecRetorno
    {
        /// <summary>
        /// The status is reached as evtTotalContrib.ideRecRetorno.ideStatus, and any of those steps
        /// can be null.
        /// </summary>
        public TStatus ideStatus { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v1_05_01")]
    public partial class ReinfEvtTotalContribInfoTotalContrib
    {
        public string nrRecArqBase { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v1_05_01")]
    public partial class TDadosProcessamentoEvento
    {
        public string idEv { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v1_05_01")]
    public partial class TRegistroOcorrencias
    {
        /// <summary>
        /// Each occurrence keeps its code and its text as strings.
        /// </summary>
        public string codResp { get; set; }
        public string dscResp { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v1_05_01")]
    public partial class TStatus
    {
        /// <summary>
        /// cdRetorno is a ushort. Reading fails on text that is not a whole number from 0 to 65535,
        /// and the value is written as 0 when unset.
        /// </summary>
        public ushort cdRetorno { get; set; }
        public string descRetorno { get; set; }
        /// <summary>
        /// One regOcorrs element per entry, placed directly inside ideStatus with no wrapper.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("regOcorrs")]
        public TRegistroOcorrencias[] regOcorrs { get; set; }
    }
}
