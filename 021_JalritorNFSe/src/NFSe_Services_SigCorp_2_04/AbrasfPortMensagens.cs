// Message contracts of the provider's service (svcutil style, ASMX body wrappers), as its client fills and reads them.
namespace Jalritor.NFS_e.NFSe_Services_SigCorp_2_04
{
    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class RecepcionarLoteRpsRequestBody
    {
        /// <summary>
        /// The field name is written as the element name inside the operation element, so it must
        /// stay xml. EmitDefaultValue false lets the data contract serializer omit the element when
        /// the field is null, and Order 0 places it first.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        /// <summary>
        /// A new body starts with xml null, so the document must be assigned before the request is
        /// sent.
        /// </summary>
        public RecepcionarLoteRpsRequestBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class RecepcionarLoteRpsResponseBody
    {
        /// <summary>
        /// This name must match the result element in the service's reply, or the returned text is
        /// not read into this field.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string RecepcionarLoteRpsResult;

        /// <summary>
        /// The field stays null until a reply is deserialized into it.
        /// </summary>
        public RecepcionarLoteRpsResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class RecepcionarLoteRpsSincronoRequest
    {
        /// <summary>
        /// IsWrapped false drops the wrapper element WCF would otherwise add around body members.
        /// This single member, named RecepcionarLoteRpsSincrono in the service namespace, is the
        /// request body's top element.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "RecepcionarLoteRpsSincrono", Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Order = 0)]
        public RecepcionarLoteRpsSincronoRequestBody Body;

        /// <summary>
        /// Body is null after construction, so callers assign a
        /// RecepcionarLoteRpsSincronoRequestBody before the call.
        /// </summary>
        public RecepcionarLoteRpsSincronoRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class RecepcionarLoteRpsSincronoRequestBody
    {
        /// <summary>
        /// The request document goes here as text and is escaped inside the xml element.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public RecepcionarLoteRpsSincronoRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class RecepcionarLoteRpsSincronoResponse
    {
        /// <summary>
        /// On the reply side, the top element of the service's response body is matched by this
        /// name and namespace and read into Body.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "RecepcionarLoteRpsSincronoResponse", Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Order = 0)]
        public RecepcionarLoteRpsSincronoResponseBody Body;

        /// <summary>
        /// Created empty. Body is filled only when a reply is deserialized.
        /// </summary>
        public RecepcionarLoteRpsSincronoResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class RecepcionarLoteRpsSincronoResponseBody
    {
        /// <summary>
        /// Holds the reply text after the call, and stays null if the reply lacks an element of
        /// this name.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string RecepcionarLoteRpsSincronoResult;

        public RecepcionarLoteRpsSincronoResponseBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class GerarNfseRequestBody
    {
        /// <summary>
        /// Like every request body in this file, GerarNfse sends one xml element holding the
        /// document.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public GerarNfseRequestBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class GerarNfseResponseBody
    {
        /// <summary>
        /// The result field name is the operation name plus Result, the pattern every response body
        /// here follows.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string GerarNfseResult;

        public GerarNfseResponseBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class CancelarNfseRequestBody
    {
        /// <summary>
        /// The cancellation document goes in this element as text.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public CancelarNfseRequestBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class CancelarNfseResponseBody
    {
        /// <summary>
        /// Read from the reply, and null when the element is absent.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string CancelarNfseResult;

        public CancelarNfseResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class SubstituirNfseRequest
    {
        /// <summary>
        /// As with the Sincrono request, this member is the body's top element, named
        /// SubstituirNfse in the service namespace, because the contract is unwrapped.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "SubstituirNfse", Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Order = 0)]
        public SubstituirNfseRequestBody Body;

        /// <summary>
        /// Body must be set before SubstituirNfse is called.
        /// </summary>
        public SubstituirNfseRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class SubstituirNfseRequestBody
    {
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public SubstituirNfseRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class SubstituirNfseResponse
    {
        /// <summary>
        /// The reply's top element must be named SubstituirNfseResponse in this namespace to be
        /// read into Body.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "SubstituirNfseResponse", Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Order = 0)]
        public SubstituirNfseResponseBody Body;

        public SubstituirNfseResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class SubstituirNfseResponseBody
    {
        /// <summary>
        /// The text returned by SubstituirNfse, or null if the reply carried no such element.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string SubstituirNfseResult;

        public SubstituirNfseResponseBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class ConsultarLoteRpsRequestBody
    {
        /// <summary>
        /// Holds the query document, with the same xml field as the other request bodies.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarLoteRpsRequestBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class ConsultarLoteRpsResponseBody
    {
        /// <summary>
        /// Returned text of ConsultarLoteRps.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarLoteRpsResult;

        public ConsultarLoteRpsResponseBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class ConsultarNfsePorRpsRequestBody
    {
        /// <summary>
        /// The document naming the RPS to look up is sent as text in this element.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarNfsePorRpsRequestBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class ConsultarNfsePorRpsResponseBody
    {
        /// <summary>
        /// Null until a reply containing this element is read.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarNfsePorRpsResult;

        public ConsultarNfsePorRpsResponseBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class ConsultarNfseServicoPrestadoRequestBody
    {
        /// <summary>
        /// Same single-field body as the other queries. Only the enclosing element name differs.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarNfseServicoPrestadoRequestBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class ConsultarNfseServicoPrestadoResponseBody
    {
        /// <summary>
        /// The result element name must match the service's reply exactly.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarNfseServicoPrestadoResult;

        public ConsultarNfseServicoPrestadoResponseBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class ConsultarNfseServicoTomadoRequestBody
    {
        /// <summary>
        /// Holds the query document for the Tomado operation.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarNfseServicoTomadoRequestBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class ConsultarNfseServicoTomadoResponseBody
    {
        /// <summary>
        /// The reply text lands here, and the caller parses it.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarNfseServicoTomadoResult;

        public ConsultarNfseServicoTomadoResponseBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class ConsultarNfseFaixaRequestBody
    {
        /// <summary>
        /// The range query document goes in this xml element.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarNfseFaixaRequestBody()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws")]
    public partial class ConsultarNfseFaixaResponseBody
    {
        /// <summary>
        /// This field name also follows the operation-plus-Result pattern.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarNfseFaixaResult;

        /// <summary>
        /// Last response body. A new operation in this file adds a request body with an xml field
        /// and a response body whose field is named after the operation plus Result.
        /// </summary>
        public ConsultarNfseFaixaResponseBody()
        {
        }
    }

}
