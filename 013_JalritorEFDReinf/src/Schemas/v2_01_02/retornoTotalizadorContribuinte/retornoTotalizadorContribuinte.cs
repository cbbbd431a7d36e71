// Layout classes of the official EFD-Reinf retornoTotalizadorContribuinte schema (v2_01_02), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorContribuinte
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// The type namespace is evtTotalContrib, not the folder name. An answer whose Reinf root
        /// is in another namespace does not bind to this class.
        /// </summary>
        public ReinfEvtTotalContrib evtTotalContrib { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v2_01_02")]
    public partial class ReinfEvtTotalContrib
    {
        /// <summary>
        /// ideRecRetorno and infoRecEv are separate children of evtTotalContrib, and each is null
        /// after reading if its element is absent.
        /// </summary>
        public ReinfEvtTotalContribIdeRecRetorno ideRecRetorno { get; set; }
        public ReinfEvtTotalContribInfoRecEv infoRecEv { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v2_01_02")]
    public partial class ReinfEvtTotalContribIdeRecRetorno
    {
        public ReinfEvtTotalContribIdeRecRetornoIdeStatus ideStatus { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v2_01_02")]
    public partial class ReinfEvtTotalContribIdeRecRetornoIdeStatus
    {
        /// <summary>
        /// ushort ranges from 0 to 65535, and an absent cdRetorno reads as 0.
        /// </summary>
        public ushort cdRetorno { get; set; }
        public string descRetorno { get; set; }
        /// <summary>
        /// One regOcorrs element per item, repeated directly inside ideStatus with no wrapper
        /// element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("regOcorrs")]
        public ReinfEvtTotalContribIdeRecRetornoIdeStatusRegOcorrs[] regOcorrs { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v2_01_02")]
    public partial class ReinfEvtTotalContribIdeRecRetornoIdeStatusRegOcorrs
    {
        public string codResp { get; set; }
        public string dscResp { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v2_01_02")]
    public partial class ReinfEvtTotalContribInfoRecEv
    {
        /// <summary>
        /// Every member of infoRecEv except dhProcess is a plain string, so tpEv, idEv and hash
        /// come back exactly as the text the answer carried.
        /// </summary>
        public string tpEv { get; set; }
        public string nrProtEntr { get; set; }
        public string idEv { get; set; }
        /// <summary>
        /// Read as xs:dateTime; a missing dhProcess leaves DateTime.MinValue.
        /// </summary>
        public System.DateTime dhProcess { get; set; }
        public string hash { get; set; }
        public string nrRecArqBase { get; set; }
    }
}
