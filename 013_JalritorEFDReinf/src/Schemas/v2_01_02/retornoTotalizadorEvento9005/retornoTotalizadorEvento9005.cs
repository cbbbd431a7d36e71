// Layout classes of the official EFD-Reinf retornoTotalizadorEvento9005 schema (v2_01_02), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento9005
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// The root keeps the name Reinf, but is bound to the retornoTotalizadorEvento9005
        /// namespace. evtExclusao and evtRet here are distinct types from the like-named ones of
        /// retornoTotalizadorEvento.
        /// </summary>
        public ReinfEvtExclusao evtExclusao { get; set; }
        public ReinfEvtRet evtRet { get; set; }
        /// <summary>
        /// evtRetPF and evtRetPJ are typed as plain strings, so their inner fields are not
        /// modelled.
        /// </summary>
        public string evtRetPF { get; set; }
        public string evtRetPJ { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02")]
    public partial class ReinfEvtExclusao
    {
        /// <summary>
        /// Here too, id is a child element, not an attribute.
        /// </summary>
        public string id { get; set; }
        /// <summary>
        /// These classes have no members: reading gives an empty object when the element exists,
        /// and null when it does not.
        /// </summary>
        public ReinfEvtExclusaoIdeContri ideContri { get; set; }
        public ReinfEvtExclusaoIdeEvento ideEvento { get; set; }
        public ReinfEvtExclusaoInfoExclusao infoExclusao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02")]
    public partial class ReinfEvtExclusaoIdeContri
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02")]
    public partial class ReinfEvtExclusaoIdeEvento
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02")]
    public partial class ReinfEvtExclusaoInfoExclusao
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02")]
    public partial class ReinfEvtRet
    {
        /// <summary>
        /// ideRecRetorno and infoRecEv are read independently, and either one is null if its
        /// element is missing.
        /// </summary>
        public ReinfEvtRetIdeRecRetorno ideRecRetorno { get; set; }
        public ReinfEvtRetInfoRecEv infoRecEv { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02")]
    public partial class ReinfEvtRetIdeRecRetorno
    {
        public ReinfEvtRetIdeRecRetornoIdeStatus ideStatus { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02")]
    public partial class ReinfEvtRetIdeRecRetornoIdeStatus
    {
        /// <summary>
        /// ushort, and an absent cdRetorno reads as 0.
        /// </summary>
        public ushort cdRetorno { get; set; }
        /// <summary>
        /// regOcorrs is declared before descRetorno, so on write it comes first, unlike in the
        /// status classes of the other answers. It is repeated directly inside ideStatus, one
        /// element per item.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("regOcorrs")]
        public ReinfEvtRetIdeRecRetornoIdeStatusRegOcorrs[] regOcorrs { get; set; }
        public string descRetorno { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02")]
    public partial class ReinfEvtRetIdeRecRetornoIdeStatusRegOcorrs
    {
        public string codResp { get; set; }
        public string dscResp { get; set; }
        /// <summary>
        /// Of the regOcorrs classes here, only this one and the evtRetCons one have localErroAviso.
        /// It is null when the answer has no such element.
        /// </summary>
        public string localErroAviso { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/retornoTotalizadorEvento9005/v2_01_02")]
    public partial class ReinfEvtRetInfoRecEv
    {
        /// <summary>
        /// There is no nrProtEntr here, unlike in the infoRecEv of evtTotal. Each string field
        /// holds the text the answer carried.
        /// </summary>
        public string tpEv { get; set; }
        public string idEv { get; set; }
        /// <summary>
        /// Read as xs:dateTime; an absent dhProcess leaves DateTime.MinValue.
        /// </summary>
        public System.DateTime dhProcess { get; set; }
        public string hash { get; set; }
        public string nrRecArqBase { get; set; }
    }
}
