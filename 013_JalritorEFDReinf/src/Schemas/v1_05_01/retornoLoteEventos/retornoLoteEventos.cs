// Layout classes of the official EFD-Reinf retornoLoteEventos schema (v1_05_01), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Reading fills whichever child elements are present and leaves the rest null. The root
        /// must be a Reinf element in the namespace declared on this class, or deserialization
        /// fails.
        /// </summary>
        public ReinfRetornoLoteEventos retornoLoteEventos { get; set; }
        /// <summary>
        /// evtExclusao and evtRet map to classes. The event-named properties after them are plain
        /// strings that take only the element's text.
        /// </summary>
        public ReinfEvtExclusao evtExclusao { get; set; }
        public ReinfEvtRet evtRet { get; set; }
        public string evtServPrest { get; set; }
        public string evtAqProd { get; set; }
        public string evtComProd { get; set; }
        public string evtInfoContri { get; set; }
        public string evtServTom { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    public partial class ReinfEvtExclusao
    {
        /// <summary>
        /// Carries no XmlAttribute, so id is read from a child element here, not from an attribute.
        /// </summary>
        public string id { get; set; }
        /// <summary>
        /// The three section types declare no members. Reading records only that each element was
        /// present; their inner elements are skipped as unknown.
        /// </summary>
        public ReinfEvtExclusaoIdeContri ideContri { get; set; }
        public ReinfEvtExclusaoIdeEvento ideEvento { get; set; }
        public ReinfEvtExclusaoInfoExclusao infoExclusao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    public partial class ReinfEvtExclusaoIdeContri
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    public partial class ReinfEvtExclusaoIdeEvento
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    public partial class ReinfEvtExclusaoInfoExclusao
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    public partial class ReinfEvtRet
    {
        /// <summary>
        /// Both are strings, so each receives the text of its matching element.
        /// </summary>
        public string ideRecRetorno { get; set; }
        public string infoRecEv { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    public partial class ReinfRetornoLoteEventos
    {
        /// <summary>
        /// status and retornoEventos are read independently, so either can be null when the answer
        /// omits it.
        /// </summary>
        public TStatus status { get; set; }
        public ReinfRetornoLoteEventosRetornoEventos retornoEventos { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    public partial class ReinfRetornoLoteEventosRetornoEventos
    {
        /// <summary>
        /// Each evento element directly inside retornoEventos becomes one array entry, with no
        /// extra wrapper.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("evento")]
        public TArquivoReinf[] evento { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    public partial class TArquivoReinf
    {
        /// <summary>
        /// Holds the event's content element as a raw XmlElement and leaves it unparsed, so any
        /// event type fits here without a class of its own.
        /// </summary>
        [System.Xml.Serialization.XmlAnyElementAttribute()]
        public System.Xml.XmlElement Any { get; set; }
        /// <summary>
        /// Read from the attribute of the evento element, kept apart from the raw content in Any.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    public partial class TDadosRegistroOcorrenciaLote
    {
        /// <summary>
        /// Each occurrence keeps its code and description as element text.
        /// </summary>
        public string codigo { get; set; }
        public string descricao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventos/v1_03_00")]
    public partial class TStatus
    {
        /// <summary>
        /// cdStatus is a string, so the status code arrives as text with no numeric check.
        /// </summary>
        public string cdStatus { get; set; }
        public string descRetorno { get; set; }
        /// <summary>
        /// XmlArrayItem gives a wrapper: one dadosRegistroOcorrenciaLote element holding one
        /// ocorrencias element per entry. Null entries are skipped on output.
        /// </summary>
        [System.Xml.Serialization.XmlArrayItemAttribute("ocorrencias", IsNullable=false)]
        public TDadosRegistroOcorrenciaLote[] dadosRegistroOcorrenciaLote { get; set; }
    }
}
