// Message contracts of the provider's service (svcutil style, ASMX body wrappers), as its client fills and reads them.
namespace Jalritor.NFS_e.NFSe_Services_IssNet_1_0
{
    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class RecepcionarLoteRpsRequest
    {
        /// <summary>
        /// IsWrapped is false, so the contract adds no wrapper of its own. This member, named
        /// RecepcionarLoteRps in the service namespace, is the operation element itself, and the
        /// data members of Body become its children.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "RecepcionarLoteRps", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public RecepcionarLoteRpsRequestBody Body;

        /// <summary>
        /// The empty constructor leaves Body null. The client's RecepcionarLoteRps(string) assigns
        /// a new RecepcionarLoteRpsRequestBody before sending.
        /// </summary>
        public RecepcionarLoteRpsRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class RecepcionarLoteRpsRequestBody
    {
        /// <summary>
        /// With EmitDefaultValue false, a null xml is left out of the request entirely. An empty
        /// string is still written as an element, because only null is the default value of a
        /// string.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        /// <summary>
        /// Leaves xml null, which, per the attribute above, would send the operation element with
        /// no children.
        /// </summary>
        public RecepcionarLoteRpsRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class RecepcionarLoteRpsResponse
    {
        /// <summary>
        /// The reply's outer element must be RecepcionarLoteRpsResponse in the same namespace. Its
        /// contents are read into Body.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "RecepcionarLoteRpsResponse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public RecepcionarLoteRpsResponseBody Body;

        public RecepcionarLoteRpsResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class RecepcionarLoteRpsResponseBody
    {
        /// <summary>
        /// The result element's name comes from this field's name. The client returns this string
        /// unchanged, so any XML inside it must be parsed by the caller.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string RecepcionarLoteRpsResult;

        /// <summary>
        /// The data contract serializer fills this object from the reply, so the constructor sets
        /// nothing.
        /// </summary>
        public RecepcionarLoteRpsResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultaSituacaoLoteRPSRequest
    {
        /// <summary>
        /// ConsultaSituacaoLoteRPS here and ConsultarSituacaoLoteRPS below are two separate
        /// operations with different element names. Each needs its own classes, and the two must
        /// not be merged.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultaSituacaoLoteRPS", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultaSituacaoLoteRPSRequestBody Body;

        public ConsultaSituacaoLoteRPSRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultaSituacaoLoteRPSRequestBody
    {
        /// <summary>
        /// The same single xml member as every request body in this namespace. A null value omits
        /// it from the message.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultaSituacaoLoteRPSRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultaSituacaoLoteRPSResponse
    {
        /// <summary>
        /// The outer reply element is ConsultaSituacaoLoteRPSResponse, with a Body type specific to
        /// this operation.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultaSituacaoLoteRPSResponse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultaSituacaoLoteRPSResponseBody Body;

        public ConsultaSituacaoLoteRPSResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultaSituacaoLoteRPSResponseBody
    {
        /// <summary>
        /// Holds the reply text read from the ConsultaSituacaoLoteRPSResult element.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultaSituacaoLoteRPSResult;

        public ConsultaSituacaoLoteRPSResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarSituacaoLoteRPSRequest
    {
        /// <summary>
        /// Differs from ConsultaSituacaoLoteRPSRequest only in the operation element name,
        /// ConsultarSituacaoLoteRPS.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarSituacaoLoteRPS", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarSituacaoLoteRPSRequestBody Body;

        public ConsultarSituacaoLoteRPSRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarSituacaoLoteRPSRequestBody
    {
        /// <summary>
        /// The xml string for ConsultarSituacaoLoteRPS. Its markup is escaped as text, not embedded
        /// as child elements.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarSituacaoLoteRPSRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarSituacaoLoteRPSResponse
    {
        /// <summary>
        /// Matched against ConsultarSituacaoLoteRPSResponse. A reply named for the other variant
        /// would not fill this Body.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarSituacaoLoteRPSResponse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarSituacaoLoteRPSResponseBody Body;

        public ConsultarSituacaoLoteRPSResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarSituacaoLoteRPSResponseBody
    {
        /// <summary>
        /// The string the client's ConsultarSituacaoLoteRPS method returns to its caller.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarSituacaoLoteRPSResult;

        public ConsultarSituacaoLoteRPSResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultaNFSePorRPSRequest
    {
        /// <summary>
        /// ConsultaNFSePorRPS and ConsultarNFSePorRPS are another pair of distinct operations with
        /// identical shapes.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultaNFSePorRPS", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultaNFSePorRPSRequestBody Body;

        public ConsultaNFSePorRPSRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultaNFSePorRPSRequestBody
    {
        /// <summary>
        /// Request text for ConsultaNFSePorRPS. Null omits the element, while an empty string sends
        /// an empty one.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultaNFSePorRPSRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultaNFSePorRPSResponse
    {
        /// <summary>
        /// The outer reply element is ConsultaNFSePorRPSResponse.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultaNFSePorRPSResponse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultaNFSePorRPSResponseBody Body;

        public ConsultaNFSePorRPSResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultaNFSePorRPSResponseBody
    {
        /// <summary>
        /// Read from ConsultaNFSePorRPSResult and handed back as-is.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultaNFSePorRPSResult;

        public ConsultaNFSePorRPSResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNFSePorRPSRequest
    {
        /// <summary>
        /// The ConsultarNFSePorRPS operation element. It is kept apart from ConsultaNFSePorRPS
        /// above.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarNFSePorRPS", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarNFSePorRPSRequestBody Body;

        public ConsultarNFSePorRPSRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarNFSePorRPSRequestBody
    {
        /// <summary>
        /// The single xml member at Order 0, like the other request bodies.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarNFSePorRPSRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNFSePorRPSResponse
    {
        /// <summary>
        /// Expects ConsultarNFSePorRPSResponse as the outer element of the reply.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarNFSePorRPSResponse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarNFSePorRPSResponseBody Body;

        public ConsultarNFSePorRPSResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarNFSePorRPSResponseBody
    {
        /// <summary>
        /// Result string for ConsultarNFSePorRPS. The field name must match the service's element
        /// name.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarNFSePorRPSResult;

        public ConsultarNFSePorRPSResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarLoteRpsRequest
    {
        /// <summary>
        /// The operation element ConsultarLoteRps, carrying the Body children.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarLoteRps", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarLoteRpsRequestBody Body;

        public ConsultarLoteRpsRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarLoteRpsRequestBody
    {
        /// <summary>
        /// XML text for ConsultarLoteRps, omitted when null.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarLoteRpsRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarLoteRpsResponse
    {
        /// <summary>
        /// Outer reply element ConsultarLoteRpsResponse.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarLoteRpsResponse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarLoteRpsResponseBody Body;

        public ConsultarLoteRpsResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarLoteRpsResponseBody
    {
        /// <summary>
        /// Returned unchanged by ConsultarLoteRps(string).
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarLoteRpsResult;

        public ConsultarLoteRpsResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNfseRequest
    {
        /// <summary>
        /// The operation element ConsultarNfse in the service namespace.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarNfse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarNfseRequestBody Body;

        public ConsultarNfseRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarNfseRequestBody
    {
        /// <summary>
        /// The xml string for ConsultarNfse. The same EmitDefaultValue rule applies to null.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarNfseRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNfseResponse
    {
        /// <summary>
        /// Outer reply element ConsultarNfseResponse.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarNfseResponse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarNfseResponseBody Body;

        public ConsultarNfseResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarNfseResponseBody
    {
        /// <summary>
        /// Reply text from the ConsultarNfseResult element.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarNfseResult;

        public ConsultarNfseResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarUrlVisualizacaoNfseRequest
    {
        /// <summary>
        /// The operation element ConsultarUrlVisualizacaoNfse.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarUrlVisualizacaoNfse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarUrlVisualizacaoNfseRequestBody Body;

        public ConsultarUrlVisualizacaoNfseRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarUrlVisualizacaoNfseRequestBody
    {
        /// <summary>
        /// Like every request body here, the input is one XML string, even though the operation
        /// returns a single result string.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarUrlVisualizacaoNfseRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarUrlVisualizacaoNfseResponse
    {
        /// <summary>
        /// Outer reply element ConsultarUrlVisualizacaoNfseResponse.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarUrlVisualizacaoNfseResponse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarUrlVisualizacaoNfseResponseBody Body;

        public ConsultarUrlVisualizacaoNfseResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarUrlVisualizacaoNfseResponseBody
    {
        /// <summary>
        /// Read as plain text. This code does not parse or check the string.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarUrlVisualizacaoNfseResult;

        public ConsultarUrlVisualizacaoNfseResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarUrlVisualizacaoNfseSerieRequest
    {
        /// <summary>
        /// A separate operation element, ConsultarUrlVisualizacaoNfseSerie, with its own classes
        /// distinct from the ones above.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarUrlVisualizacaoNfseSerie", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarUrlVisualizacaoNfseSerieRequestBody Body;

        public ConsultarUrlVisualizacaoNfseSerieRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarUrlVisualizacaoNfseSerieRequestBody
    {
        /// <summary>
        /// The xml string for this operation, omitted when null.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public ConsultarUrlVisualizacaoNfseSerieRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarUrlVisualizacaoNfseSerieResponse
    {
        /// <summary>
        /// Outer reply element ConsultarUrlVisualizacaoNfseSerieResponse.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "ConsultarUrlVisualizacaoNfseSerieResponse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public ConsultarUrlVisualizacaoNfseSerieResponseBody Body;

        public ConsultarUrlVisualizacaoNfseSerieResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class ConsultarUrlVisualizacaoNfseSerieResponseBody
    {
        /// <summary>
        /// Returned unchanged by the matching client method.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string ConsultarUrlVisualizacaoNfseSerieResult;

        public ConsultarUrlVisualizacaoNfseSerieResponseBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class CancelarNfseRequest
    {
        /// <summary>
        /// The operation element CancelarNfse, with the same unwrapped layout as the others.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "CancelarNfse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public CancelarNfseRequestBody Body;

        public CancelarNfseRequest()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class CancelarNfseRequestBody
    {
        /// <summary>
        /// XML text for CancelarNfse. Null drops the element from the request.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string xml;

        public CancelarNfseRequestBody()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class CancelarNfseResponse
    {
        /// <summary>
        /// Outer reply element CancelarNfseResponse.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Name = "CancelarNfseResponse", Namespace = "http://www.issnetonline.com.br/webservice/nfd", Order = 0)]
        public CancelarNfseResponseBody Body;

        public CancelarNfseResponse()
        {
        }
    }

    [System.Runtime.Serialization.DataContract(Namespace = "http://www.issnetonline.com.br/webservice/nfd")]
    public partial class CancelarNfseResponseBody
    {
        /// <summary>
        /// Reply text from CancelarNfseResult, passed back to the caller without being parsed.
        /// </summary>
        [System.Runtime.Serialization.DataMember(EmitDefaultValue = false, Order = 0)]
        public string CancelarNfseResult;

        public CancelarNfseResponseBody()
        {
        }
    }

    public partial class ServicosSoapClient : System.ServiceModel.ClientBase<ServicosSoap>, ServicosSoap
    {
        /// <summary>
        /// This constructor reads no endpoint configuration. The caller's binding sets transport,
        /// security and timeouts, and remoteAddress sets where the calls go.
        /// </summary>
        public ServicosSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// Explicit interface implementation. It hands the message contract to the WCF channel from
        /// ClientBase, which makes the SOAP call. Transport errors and SOAP faults surface from
        /// here as exceptions, and nothing in this class catches them.
        /// </summary>
        RecepcionarLoteRpsResponse ServicosSoap.RecepcionarLoteRps(RecepcionarLoteRpsRequest request)
        {
            return base.Channel.RecepcionarLoteRps(request);
        }

        /// <summary>
        /// Turns a raw XML string into the message contract, calls the service synchronously and
        /// unwraps the result string. It blocks until the reply arrives or the binding's timeout
        /// expires.
        /// </summary>
        public string RecepcionarLoteRps(string xml)
        {
            RecepcionarLoteRpsRequest inValue = new RecepcionarLoteRpsRequest();
            // Body must be created before xml is set, because the request constructor leaves it
            // null.
            inValue.Body = new RecepcionarLoteRpsRequestBody();
            inValue.Body.xml = xml;
            // The cast is needed because the message-contract overload is an explicit interface
            // member. It is not visible through the class type, so only the string overload would
            // be found without it.
            RecepcionarLoteRpsResponse retVal = ((ServicosSoap)(this)).RecepcionarLoteRps(inValue);
            // If the reply's Body is null, this line throws NullReferenceException. A null result
            // field is returned as null.
            return retVal.Body.RecepcionarLoteRpsResult;
        }

        /// <summary>
        /// Forwards the ConsultaSituacaoLoteRPS contract to the channel unchanged.
        /// </summary>
        ConsultaSituacaoLoteRPSResponse ServicosSoap.ConsultaSituacaoLoteRPS(ConsultaSituacaoLoteRPSRequest request)
        {
            return base.Channel.ConsultaSituacaoLoteRPS(request);
        }

        /// <summary>
        /// Same four steps as RecepcionarLoteRps(string): build the request, set xml, call through
        /// the interface, return the result.
        /// </summary>
        public string ConsultaSituacaoLoteRPS(string xml)
        {
            ConsultaSituacaoLoteRPSRequest inValue = new ConsultaSituacaoLoteRPSRequest();
            inValue.Body = new ConsultaSituacaoLoteRPSRequestBody();
            inValue.Body.xml = xml;
            // Goes through the explicit ServicosSoap member, which uses base.Channel.
            ConsultaSituacaoLoteRPSResponse retVal = ((ServicosSoap)(this)).ConsultaSituacaoLoteRPS(inValue);
            return retVal.Body.ConsultaSituacaoLoteRPSResult;
        }

        /// <summary>
        /// Forwarding for ConsultarSituacaoLoteRPS. It is a different SOAP operation from
        /// ConsultaSituacaoLoteRPS.
        /// </summary>
        ConsultarSituacaoLoteRPSResponse ServicosSoap.ConsultarSituacaoLoteRPS(ConsultarSituacaoLoteRPSRequest request)
        {
            return base.Channel.ConsultarSituacaoLoteRPS(request);
        }

        /// <summary>
        /// String wrapper for ConsultarSituacaoLoteRPS. Callers choosing between the two similar
        /// names get different operation elements on the wire.
        /// </summary>
        public string ConsultarSituacaoLoteRPS(string xml)
        {
            ConsultarSituacaoLoteRPSRequest inValue = new ConsultarSituacaoLoteRPSRequest();
            inValue.Body = new ConsultarSituacaoLoteRPSRequestBody();
            inValue.Body.xml = xml;
            ConsultarSituacaoLoteRPSResponse retVal = ((ServicosSoap)(this)).ConsultarSituacaoLoteRPS(inValue);
            // Throws NullReferenceException if the reply's Body is null.
            return retVal.Body.ConsultarSituacaoLoteRPSResult;
        }

        ConsultaNFSePorRPSResponse ServicosSoap.ConsultaNFSePorRPS(ConsultaNFSePorRPSRequest request)
        {
            return base.Channel.ConsultaNFSePorRPS(request);
        }

        /// <summary>
        /// String wrapper for ConsultaNFSePorRPS, following the same pattern.
        /// </summary>
        public string ConsultaNFSePorRPS(string xml)
        {
            ConsultaNFSePorRPSRequest inValue = new ConsultaNFSePorRPSRequest();
            inValue.Body = new ConsultaNFSePorRPSRequestBody();
            inValue.Body.xml = xml;
            ConsultaNFSePorRPSResponse retVal = ((ServicosSoap)(this)).ConsultaNFSePorRPS(inValue);
            return retVal.Body.ConsultaNFSePorRPSResult;
        }

        /// <summary>
        /// Forwards ConsultarNFSePorRPS to the channel.
        /// </summary>
        ConsultarNFSePorRPSResponse ServicosSoap.ConsultarNFSePorRPS(ConsultarNFSePorRPSRequest request)
        {
            return base.Channel.ConsultarNFSePorRPS(request);
        }

        /// <summary>
        /// String wrapper for ConsultarNFSePorRPS, distinct from ConsultaNFSePorRPS.
        /// </summary>
        public string ConsultarNFSePorRPS(string xml)
        {
            ConsultarNFSePorRPSRequest inValue = new ConsultarNFSePorRPSRequest();
            inValue.Body = new ConsultarNFSePorRPSRequestBody();
            inValue.Body.xml = xml;
            ConsultarNFSePorRPSResponse retVal = ((ServicosSoap)(this)).ConsultarNFSePorRPS(inValue);
            return retVal.Body.ConsultarNFSePorRPSResult;
        }

        ConsultarLoteRpsResponse ServicosSoap.ConsultarLoteRps(ConsultarLoteRpsRequest request)
        {
            return base.Channel.ConsultarLoteRps(request);
        }

        /// <summary>
        /// String wrapper for ConsultarLoteRps. The returned text is the service's reply, unparsed.
        /// </summary>
        public string ConsultarLoteRps(string xml)
        {
            ConsultarLoteRpsRequest inValue = new ConsultarLoteRpsRequest();
            inValue.Body = new ConsultarLoteRpsRequestBody();
            inValue.Body.xml = xml;
            ConsultarLoteRpsResponse retVal = ((ServicosSoap)(this)).ConsultarLoteRps(inValue);
            return retVal.Body.ConsultarLoteRpsResult;
        }

        /// <summary>
        /// Forwards ConsultarNfse to the channel.
        /// </summary>
        ConsultarNfseResponse ServicosSoap.ConsultarNfse(ConsultarNfseRequest request)
        {
            return base.Channel.ConsultarNfse(request);
        }

        /// <summary>
        /// String wrapper for ConsultarNfse, building a fresh request and body on each call.
        /// </summary>
        public string ConsultarNfse(string xml)
        {
            ConsultarNfseRequest inValue = new ConsultarNfseRequest();
            inValue.Body = new ConsultarNfseRequestBody();
            inValue.Body.xml = xml;
            ConsultarNfseResponse retVal = ((ServicosSoap)(this)).ConsultarNfse(inValue);
            return retVal.Body.ConsultarNfseResult;
        }

        ConsultarUrlVisualizacaoNfseResponse ServicosSoap.ConsultarUrlVisualizacaoNfse(ConsultarUrlVisualizacaoNfseRequest request)
        {
            return base.Channel.ConsultarUrlVisualizacaoNfse(request);
        }

        /// <summary>
        /// String wrapper for ConsultarUrlVisualizacaoNfse. It returns whatever string the service
        /// sends.
        /// </summary>
        public string ConsultarUrlVisualizacaoNfse(string xml)
        {
            ConsultarUrlVisualizacaoNfseRequest inValue = new ConsultarUrlVisualizacaoNfseRequest();
            inValue.Body = new ConsultarUrlVisualizacaoNfseRequestBody();
            inValue.Body.xml = xml;
            ConsultarUrlVisualizacaoNfseResponse retVal = ((ServicosSoap)(this)).ConsultarUrlVisualizacaoNfse(inValue);
            return retVal.Body.ConsultarUrlVisualizacaoNfseResult;
        }

        /// <summary>
        /// Forwards ConsultarUrlVisualizacaoNfseSerie to the channel.
        /// </summary>
        ConsultarUrlVisualizacaoNfseSerieResponse ServicosSoap.ConsultarUrlVisualizacaoNfseSerie(ConsultarUrlVisualizacaoNfseSerieRequest request)
        {
            return base.Channel.ConsultarUrlVisualizacaoNfseSerie(request);
        }

        /// <summary>
        /// String wrapper for ConsultarUrlVisualizacaoNfseSerie, with the same null handling as the
        /// others.
        /// </summary>
        public string ConsultarUrlVisualizacaoNfseSerie(string xml)
        {
            ConsultarUrlVisualizacaoNfseSerieRequest inValue = new ConsultarUrlVisualizacaoNfseSerieRequest();
            inValue.Body = new ConsultarUrlVisualizacaoNfseSerieRequestBody();
            inValue.Body.xml = xml;
            ConsultarUrlVisualizacaoNfseSerieResponse retVal = ((ServicosSoap)(this)).ConsultarUrlVisualizacaoNfseSerie(inValue);
            return retVal.Body.ConsultarUrlVisualizacaoNfseSerieResult;
        }

        /// <summary>
        /// Forwards CancelarNfse to the channel.
        /// </summary>
        CancelarNfseResponse ServicosSoap.CancelarNfse(CancelarNfseRequest request)
        {
            return base.Channel.CancelarNfse(request);
        }

        /// <summary>
        /// String wrapper for CancelarNfse. A null xml sends the operation element with no xml
        /// child.
        /// </summary>
        public string CancelarNfse(string xml)
        {
            CancelarNfseRequest inValue = new CancelarNfseRequest();
            inValue.Body = new CancelarNfseRequestBody();
            inValue.Body.xml = xml;
            CancelarNfseResponse retVal = ((ServicosSoap)(this)).CancelarNfse(inValue);
            // Returns the service's CancelarNfseResult text. A null Body throws
            // NullReferenceException here.
            return retVal.Body.CancelarNfseResult;
        }

    }
}
