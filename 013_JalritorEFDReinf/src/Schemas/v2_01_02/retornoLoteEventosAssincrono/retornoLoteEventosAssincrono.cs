// Layout classes of the official EFD-Reinf asynchronous lot answer (retornoLoteEventosAssincrono) schemas, with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventosAssincrono/v1_00_00")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventosAssincrono/v1_00_00", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Unlike the event classes, these types are named rather than anonymous, and all of them
        /// use the retornoLoteEventosAssincrono v1_00_00 namespace. Only a Reinf root in that
        /// namespace deserializes into this class.
        /// </summary>
        public ReinfRetornoLoteEventosAssincrono retornoLoteEventosAssincrono { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventosAssincrono/v1_00_00")]
    public partial class ReinfRetornoLoteEventosAssincrono
    {
        /// <summary>
        /// status, dadosRecepcaoLote and retornoEventos are independent properties. Any of them
        /// that is absent from the answer stays null after reading.
        /// </summary>
        public TStatus status { get; set; }
        public ReinfRetornoLoteEventosAssincronoDadosRecepcaoLote dadosRecepcaoLote { get; set; }
        public ReinfRetornoLoteEventosAssincronoRetornoEventos retornoEventos { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventosAssincrono/v1_00_00")]
    public partial class TStatus
    {
        /// <summary>
        /// ushort ranges from 0 to 65535. A missing cdResposta reads as 0, which cannot be told
        /// apart from an actual 0.
        /// </summary>
        public ushort cdResposta { get; set; }
        public string descResposta { get; set; }
        /// <summary>
        /// XmlArrayItem maps this array to a wrapper ocorrencias element that holds one ocorrencia
        /// element per item. Because IsNullable is false, null items are skipped on write instead
        /// of being written as nil.
        /// </summary>
        [System.Xml.Serialization.XmlArrayItemAttribute("ocorrencia", IsNullable=false)]
        public TOcorrenciasOcorrencia[] ocorrencias { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventosAssincrono/v1_00_00")]
    public partial class TOcorrenciasOcorrencia
    {
        /// <summary>
        /// byte, so an ocorrencia that has no tipo reads as 0.
        /// </summary>
        public byte tipo { get; set; }
        public string localizacao { get; set; }
        public string codigo { get; set; }
        public string descricao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventosAssincrono/v1_00_00")]
    public partial class ReinfRetornoLoteEventosAssincronoDadosRecepcaoLote
    {
        /// <summary>
        /// Read as xs:dateTime; a missing dhRecepcao leaves DateTime.MinValue.
        /// </summary>
        public System.DateTime dhRecepcao { get; set; }
        public string versaoAplicativoRecepcao { get; set; }
        public string protocoloEnvio { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventosAssincrono/v1_00_00")]
    public partial class ReinfRetornoLoteEventosAssincronoRetornoEventos
    {
        /// <summary>
        /// One evento element per item, repeated directly under retornoEventos with no further
        /// wrapper.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("evento")]
        public ReinfRetornoLoteEventosAssincronoRetornoEventosEvento[] evento { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoLoteEventosAssincrono/v1_00_00")]
    public partial class ReinfRetornoLoteEventosAssincronoRetornoEventosEvento
    {
        /// <summary>The retornoEvento element, which holds the event's answer (Reinf with evtTotal or evtRetCons).</summary>
        public System.Xml.XmlElement retornoEvento { get; set; }
        /// <summary>
        /// Capitalised Id: XML names are case-sensitive, so only an Id attribute fills this
        /// property, not the lowercase id used by the event classes.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Id { get; set; }
    }
}
