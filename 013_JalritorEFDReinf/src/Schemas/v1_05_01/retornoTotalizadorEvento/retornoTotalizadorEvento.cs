// Layout classes of the official EFD-Reinf retornoTotalizadorEvento schema (v1_05_01), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Several event slots share this root. Reading fills the one present and leaves the others
        /// null, and the event-named string properties take only element text.
        /// </summary>
        public ReinfEvtTotal evtTotal { get; set; }
        public ReinfEvtExclusao evtExclusao { get; set; }
        public ReinfEvtRet evtRet { get; set; }
        public string evtServPrest { get; set; }
        public string evtAqProd { get; set; }
        public string evtComProd { get; set; }
        public string evtInfoContri { get; set; }
        public string evtServTom { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class ReinfEvtExclusao
    {
        /// <summary>
        /// Same shape as in the lot answer: id is a child element, and the three section types have
        /// no members, so their contents are skipped when read.
        /// </summary>
        public string id { get; set; }
        public ReinfEvtExclusaoIdeContri ideContri { get; set; }
        public ReinfEvtExclusaoIdeEvento ideEvento { get; set; }
        public ReinfEvtExclusaoInfoExclusao infoExclusao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class ReinfEvtExclusaoIdeContri
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class ReinfEvtExclusaoIdeEvento
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class ReinfEvtExclusaoInfoExclusao
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class ReinfEvtRet
    {
        /// <summary>
        /// evtRet reuses the ideRecRetorno and infoRecEv types of evtTotal, so status and
        /// processing data are read the same way from either event.
        /// </summary>
        public ReinfEvtTotalIdeRecRetorno ideRecRetorno { get; set; }
        public ReinfEvtTotalInfoRecEv infoRecEv { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class ReinfEvtTotal
    {
        /// <summary>
        /// infoTotal is the only section evtTotal has beyond the two it shares with evtRet.
        /// </summary>
        public ReinfEvtTotalIdeRecRetorno ideRecRetorno { get; set; }
        public ReinfEvtTotalInfoRecEv infoRecEv { get; set; }
        public ReinfEvtTotalInfoTotal infoTotal { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class ReinfEvtTotalIdeRecRetorno
    {
        /// <summary>
        /// The status sits at evtTotal.ideRecRetorno.ideStatus or evtRet.ideRecRetorno.ideStatus,
        /// depending on which event the answer carries.
        /// </summary>
        public TStatus ideStatus { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class ReinfEvtTotalInfoRecEv
    {
        /// <summary>
        /// Every field here except dhProcess is a string, so it is kept as the text received.
        /// </summary>
        public string nrProtEntr { get; set; }
        /// <summary>
        /// No DataType is given, so dhProcess is read as xs:dateTime text with both date and time.
        /// A malformed value fails deserialization, and an absent one leaves DateTime.MinValue.
        /// </summary>
        public System.DateTime dhProcess { get; set; }
        public string tpEv { get; set; }
        public string idEv { get; set; }
        public string hash { get; set; }
        /// <summary>
        /// nrRecArqBase appears both here and in infoTotal, and each copy is read only from its own
        /// parent element.
        /// </summary>
        public string nrRecArqBase { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class ReinfEvtTotalInfoTotal
    {
        public string nrRecArqBase { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class TRegistroOcorrencias
    {
        public string codResp { get; set; }
        public string dscResp { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evtTotal/v1_05_01")]
    public partial class TStatus
    {
        /// <summary>
        /// As in the contributor totalizer, cdRetorno must be a whole number from 0 to 65535 or
        /// reading fails.
        /// </summary>
        public ushort cdRetorno { get; set; }
        public string descRetorno { get; set; }
        /// <summary>
        /// Each entry becomes one regOcorrs element directly inside ideStatus.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("regOcorrs")]
        public TRegistroOcorrencias[] regOcorrs { get; set; }
        /// <summary>
        /// A plain string here that takes element text, unlike the wrapped array of the same name
        /// in the lot answer.
        /// </summary>
        public string dadosRegistroOcorrenciaLote { get; set; }
    }
}
