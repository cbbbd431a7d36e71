// Layout classes of the official EFD-Reinf envioLoteEventos schema (v1_05_01), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventos/v1_05_01")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventos/v1_05_01", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// The root's children become elements in the envioLoteEventos namespace. XmlSerializer
        /// writes them in the order these properties are declared, and it leaves out any that are
        /// null. So a root with only loteEventos set produces just &lt;loteEventos&gt; under
        /// &lt;Reinf&gt;.
        /// </summary>
        public ReinfLoteEventos loteEventos { get; set; }
        public ReinfEvtExclusao evtExclusao { get; set; }
        public ReinfEvtRet evtRet { get; set; }
        /// <summary>
        /// These event properties are plain strings, so their content is written as escaped text
        /// inside the element, not as nested XML. For example, a value containing '&lt;' comes out
        /// as '&amp;lt;'.
        /// </summary>
        public string evtServPrest { get; set; }
        public string evtAqProd { get; set; }
        public string evtComProd { get; set; }
        public string evtInfoContri { get; set; }
        public string evtServTom { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventos/v1_05_01")]
    public partial class ReinfEvtExclusao
    {
        /// <summary>
        /// Unlike TArquivoeReinf.id, this id has no XmlAttribute mapping, so XmlSerializer writes
        /// it as an &lt;id&gt; child element placed before ideContri.
        /// </summary>
        public string id { get; set; }
        /// <summary>
        /// The three child types declare no members. When set, each serializes as an empty element,
        /// and on reading, any content found inside them is dropped.
        /// </summary>
        public ReinfEvtExclusaoIdeContri ideContri { get; set; }
        public ReinfEvtExclusaoIdeEvento ideEvento { get; set; }
        public ReinfEvtExclusaoInfoExclusao infoExclusao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventos/v1_05_01")]
    public partial class ReinfEvtExclusaoIdeContri
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventos/v1_05_01")]
    public partial class ReinfEvtExclusaoIdeEvento
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventos/v1_05_01")]
    public partial class ReinfEvtExclusaoInfoExclusao
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventos/v1_05_01")]
    public partial class ReinfEvtRet
    {
        /// <summary>
        /// Both are strings, so each is written as text and left out when null.
        /// </summary>
        public string ideRecRetorno { get; set; }
        public string infoRecEv { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventos/v1_05_01")]
    public partial class ReinfLoteEventos
    {
        /// <summary>
        /// XmlElement on the array flattens it: each item becomes its own &lt;evento&gt; element
        /// directly under &lt;loteEventos&gt;, with no wrapper element. A null or empty array
        /// writes no evento at all.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("evento")]
        public TArquivoeReinf[] evento { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/envioLoteEventos/v1_05_01")]
    public partial class TArquivoeReinf
    {
        /// <summary>
        /// XmlAnyElement lets the evento hold an element of any name and namespace. An event
        /// document built from another schema's classes can be placed here as an XmlElement, and it
        /// is written out as it stands without these classes knowing its type.
        /// </summary>
        [System.Xml.Serialization.XmlAnyElementAttribute()]
        public System.Xml.XmlElement Any { get; set; }
        /// <summary>
        /// Written as the id attribute on the &lt;evento&gt; start tag, and omitted when null.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
    }
}
