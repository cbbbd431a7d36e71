// Layout classes of the official EFD-Reinf 2.01.02 evtRetCons (R-9015 answer) schemas, with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEventoR4Consulta
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Bound to the evtRetCons v2_01_02 namespace, so a Reinf root in any other namespace does
        /// not deserialize into this class.
        /// </summary>
        public ReinfEvtRetCons evtRetCons { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02")]
    public partial class ReinfEvtRetConsIdeEvento
    {
        /// <summary>
        /// perApur is kept as text, so its format is whatever the answer sends.
        /// </summary>
        public string perApur { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02")]
    public partial class ReinfEvtRetConsIdeContri
    {
        /// <summary>
        /// byte: an absent tpInsc reads as 0, and a value above 255 makes reading fail.
        /// </summary>
        public byte tpInsc { get; set; }
        /// <summary>
        /// A string, so leading zeros in the inscription number are kept.
        /// </summary>
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02")]
    public partial class ReinfEvtRetConsIdeRecRetorno
    {
        /// <summary>
        /// A null ideStatus writes no element, and the property stays null when the answer lacks
        /// it.
        /// </summary>
        public ReinfEvtRetConsIdeRecRetornoIdeStatus ideStatus { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02")]
    public partial class ReinfEvtRetConsIdeRecRetornoIdeStatus
    {
        /// <summary>
        /// ushort, and an absent cdRetorno reads as 0.
        /// </summary>
        public ushort cdRetorno { get; set; }
        public string descRetorno { get; set; }
        /// <summary>
        /// One regOcorrs element per item, repeated directly inside ideStatus with no wrapper.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("regOcorrs")]
        public ReinfEvtRetConsIdeRecRetornoIdeStatusRegOcorrs[] regOcorrs { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02")]
    public partial class ReinfEvtRetConsIdeRecRetornoIdeStatusRegOcorrs
    {
        /// <summary>
        /// tpOcorr is a byte while the other members are strings, so a missing tpOcorr reads as 0.
        /// </summary>
        public byte tpOcorr { get; set; }
        /// <summary>
        /// Elements are written in declaration order, with tpOcorr and localErroAviso ahead of
        /// codResp and dscResp.
        /// </summary>
        public string localErroAviso { get; set; }
        public string codResp { get; set; }
        public string dscResp { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02")]
    public partial class ReinfEvtRetConsInfoRecEv
    {
        /// <summary>
        /// This class has two DateTime members, dhRecepcao and dhProcess, and both are read as
        /// xs:dateTime. The remaining members are strings, written back unchanged.
        /// </summary>
        public string nrRecArqBase { get; set; }
        public string nrProtLote { get; set; }
        /// <summary>
        /// An absent dhRecepcao leaves DateTime.MinValue.
        /// </summary>
        public System.DateTime dhRecepcao { get; set; }
        public string nrProtEntr { get; set; }
        /// <summary>
        /// An absent dhProcess likewise leaves DateTime.MinValue.
        /// </summary>
        public System.DateTime dhProcess { get; set; }
        public string tpEv { get; set; }
        public string idEv { get; set; }
        public string hash { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02")]
    public partial class ReinfEvtRetConsInfoCR_CNR
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02")]
    public partial class ReinfEvtRetConsInfoTotalCR
    {
    }
}
