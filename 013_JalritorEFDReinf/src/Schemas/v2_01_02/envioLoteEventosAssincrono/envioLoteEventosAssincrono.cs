// Layout classes of the official EFD-Reinf asynchronous lot (envioLoteEventosAssincrono) schemas, with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventosAssincrono/v1_00_00")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventosAssincrono/v1_00_00", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Root of an outgoing lot. Children are written in declaration order, so ideContribuinte
        /// comes before eventos.
        /// </summary>
        public ReinfEnvioLoteEventos envioLoteEventos { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventosAssincrono/v1_00_00")]
    public partial class ReinfEnvioLoteEventos
    {
        public TIdeContribuinte ideContribuinte { get; set; }
        public ReinfEnvioLoteEventosEventos eventos { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventosAssincrono/v1_00_00")]
    public partial class TIdeContribuinte
    {
        /// <summary>
        /// tpInsc is a byte, so it is always written, as 0 when unset.
        /// </summary>
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventosAssincrono/v1_00_00")]
    public partial class ReinfEnvioLoteEventosEventos
    {
        /// <summary>
        /// Each entry becomes one evento element inside eventos, so the array length is the number
        /// of events sent in the lot.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("evento")]
        public TArquivoReinf[] evento { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventosAssincrono/v1_00_00")]
    public partial class TArquivoReinf
    {
        /// <summary>
        /// The event's own XML is placed here as an XmlElement and written as is, keeping its own
        /// element name and namespace.
        /// </summary>
        [System.Xml.Serialization.XmlAnyElementAttribute()]
        public System.Xml.XmlElement Any { get; set; }
        /// <summary>
        /// Written as the Id attribute of evento, with a capital I, unlike the lowercase id on the
        /// other types. DataType ID types it as xs:ID.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="ID")]
        public string Id { get; set; }
    }
}
