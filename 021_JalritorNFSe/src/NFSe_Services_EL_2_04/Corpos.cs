// Body types of the provider's ABRASF service (WSDL): each operation sends an input with the header
// and the layout XML and answers an output holding the provider's XML.
using System.Xml.Serialization;

namespace Jalritor.NFS_e.NFSe_Services_EL_2_04
{
    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class CancelarNfse
    {
        [XmlElement("CancelarNfseRequest", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public input CancelarNfseRequest { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class CancelarNfseResponse
    {
        /// <summary>
        /// The C# property is named Resposta, but the XML element is CancelarNfseResponse. Changing
        /// the element string, not the property name, is what changes the wire format. Like the
        /// request's child, this element is unqualified.
        /// </summary>
        [XmlElement("CancelarNfseResponse", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public output Resposta { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarLoteRps
    {
        /// <summary>
        /// Every other operation repeats this pair. The request holds an element
        /// &lt;Operation&gt;Request containing input, and the response class maps Resposta to
        /// &lt;Operation&gt;Response containing output.
        /// </summary>
        [XmlElement("ConsultarLoteRpsRequest", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public input ConsultarLoteRpsRequest { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarLoteRpsResponse
    {
        [XmlElement("ConsultarLoteRpsResponse", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public output Resposta { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarNfsePorFaixa
    {
        [XmlElement("ConsultarNfsePorFaixaRequest", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public input ConsultarNfsePorFaixaRequest { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarNfsePorFaixaResponse
    {
        [XmlElement("ConsultarNfsePorFaixaResponse", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public output Resposta { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarNfsePorRps
    {
        [XmlElement("ConsultarNfsePorRpsRequest", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public input ConsultarNfsePorRpsRequest { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarNfsePorRpsResponse
    {
        [XmlElement("ConsultarNfsePorRpsResponse", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public output Resposta { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarNfseServicoPrestado
    {
        [XmlElement("ConsultarNfseServicoPrestadoRequest", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public input ConsultarNfseServicoPrestadoRequest { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarNfseServicoPrestadoResponse
    {
        [XmlElement("ConsultarNfseServicoPrestadoResponse", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public output Resposta { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarNfseServicoTomado
    {
        [XmlElement("ConsultarNfseServicoTomadoRequest", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public input ConsultarNfseServicoTomadoRequest { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class ConsultarNfseServicoTomadoResponse
    {
        [XmlElement("ConsultarNfseServicoTomadoResponse", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public output Resposta { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class GerarNfse
    {
        /// <summary>
        /// GerarNfse has the same shape. The element name must match the provider's WSDL exactly,
        /// because XmlSerializer matches by name and namespace and leaves unmatched members null.
        /// </summary>
        [XmlElement("GerarNfseRequest", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public input GerarNfseRequest { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class GerarNfseResponse
    {
        [XmlElement("GerarNfseResponse", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public output Resposta { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class RecepcionarLoteRps
    {
        [XmlElement("RecepcionarLoteRpsRequest", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public input RecepcionarLoteRpsRequest { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class RecepcionarLoteRpsResponse
    {
        /// <summary>
        /// When reading, a child element that is not named RecepcionarLoteRpsResponse, or that
        /// carries a namespace, leaves Resposta null instead of raising an error.
        /// </summary>
        [XmlElement("RecepcionarLoteRpsResponse", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public output Resposta { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class RecepcionarLoteRpsSincrono
    {
        [XmlElement("RecepcionarLoteRpsSincronoRequest", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public input RecepcionarLoteRpsSincronoRequest { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class RecepcionarLoteRpsSincronoResponse
    {
        [XmlElement("RecepcionarLoteRpsSincronoResponse", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public output Resposta { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class SubstituirNfse
    {
        /// <summary>
        /// SubstituirNfse follows the same rule. Its input carries both strings like every other
        /// operation, so one input type serves them all.
        /// </summary>
        [XmlElement("SubstituirNfseRequest", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public input SubstituirNfseRequest { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://nfse.abrasf.org.br")]
    public partial class SubstituirNfseResponse
    {
        [XmlElement("SubstituirNfseResponse", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public output Resposta { get; set; }
    }

    [XmlType(Namespace = "http://nfse.abrasf.org.br")]
    public partial class input
    {
        /// <summary>
        /// Header and data travel as plain strings, so the serializer escapes any markup inside
        /// them (&lt; becomes &amp;lt;). The provider receives the layout as text, not as nested
        /// elements.
        /// </summary>
        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string nfseCabecMsg { get; set; }

        /// <summary>
        /// With no Order set, the elements are written in declaration order: nfseCabecMsg first,
        /// then nfseDadosMsg. A null string is left out of the output.
        /// </summary>
        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string nfseDadosMsg { get; set; }
    }

    [XmlType(Namespace = "http://nfse.abrasf.org.br")]
    public partial class output
    {
        /// <summary>
        /// The provider's XML arrives escaped on the wire and is unescaped into this string, which
        /// callers parse themselves. It stays null if the element is missing.
        /// </summary>
        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string outputXML { get; set; }
    }

}
