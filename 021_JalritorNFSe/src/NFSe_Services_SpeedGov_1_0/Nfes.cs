// Service contract and client of the provider's NFS-e web service (svcutil style), as its Transmissao calls it:
// each operation takes the fixed header and the signed request as text and answers with the result XML as text.
// The message classes of RecepcionarLoteRps, ConsultarSituacaoLoteRps and ConsultarNfsePorRps stand in Elegiv_1.ws.cs;
// those of ConsultarLoteRps and CancelarNfse are written here in the same form.
namespace Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0
{
    /// <summary>
    /// The contract namespace is the ABRASF nfse.xsd URI, the same one the message classes below
    /// give their body elements. ConfigurationName only matters to ClientBase constructors that
    /// read endpoint configuration, and NfesClient has only the binding-and-address constructor.
    /// </summary>
    [System.ServiceModel.ServiceContractAttribute(Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", ConfigurationName = "Nfes")]
    public interface Nfes
    {
        /// <summary>
        /// Operations take and return message-contract classes rather than strings, so the element
        /// names on the wire come from those classes. ReplyAction "*" accepts the reply whatever
        /// action header the server puts on it.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "", ReplyAction = "*")]
        RecepcionarLoteRpsResponse RecepcionarLoteRps(RecepcionarLoteRpsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action = "", ReplyAction = "*")]
        ConsultarSituacaoLoteRpsResponse ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRpsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action = "", ReplyAction = "*")]
        ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action = "", ReplyAction = "*")]
        ConsultarLoteRpsResponse ConsultarLoteRps(ConsultarLoteRpsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action = "", ReplyAction = "*")]
        CancelarNfseResponse CancelarNfse(CancelarNfseRequest request);
    }

    /// <summary>
    /// Joins the contract with IClientChannel. This is the type a ChannelFactory&lt;NfesChannel&gt;
    /// can create when a caller wants a proxy it can open, close and dispose itself, without going
    /// through NfesClient.
    /// </summary>
    public interface NfesChannel : Nfes, System.ServiceModel.IClientChannel
    {
    }

    public partial class NfesClient : System.ServiceModel.ClientBase<Nfes>, Nfes
    {
        /// <summary>
        /// Binding and address come from the caller and no configuration section is read, so
        /// transport, security and timeouts are whatever the passed binding carries.
        /// </summary>
        public NfesClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// The explicit implementation keeps the message-level signature off the class's public
        /// surface. It hands the request to the channel that ClientBase creates.
        /// </summary>
        RecepcionarLoteRpsResponse Nfes.RecepcionarLoteRps(RecepcionarLoteRpsRequest request)
        {
            return base.Channel.RecepcionarLoteRps(request);
        }

        public string RecepcionarLoteRps(string header, string parameters)
        {
            // Wraps the two strings in a body and the body in the request message, so header comes
            // before parameters in the SOAP body, as their DataMember Order values fix.
            RecepcionarLoteRpsRequest inValue = new RecepcionarLoteRpsRequest(new RecepcionarLoteRpsRequestBody(header, parameters));
            // The cast is needed to reach the explicit message-level method above. Without it the
            // call would resolve only against the public (string, string) overload and would not
            // compile.
            RecepcionarLoteRpsResponse retVal = ((Nfes)(this)).RecepcionarLoteRps(inValue);
            // Only the text of the return element is handed back; the caller gets the result XML
            // as an unparsed string.
            return retVal.Body.@return;
        }

        ConsultarSituacaoLoteRpsResponse Nfes.ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRpsRequest request)
        {
            return base.Channel.ConsultarSituacaoLoteRps(request);
        }

        public string ConsultarSituacaoLoteRps(string header, string parameters)
        {
            ConsultarSituacaoLoteRpsRequest inValue = new ConsultarSituacaoLoteRpsRequest(new ConsultarSituacaoLoteRpsRequestBody(header, parameters));
            ConsultarSituacaoLoteRpsResponse retVal = ((Nfes)(this)).ConsultarSituacaoLoteRps(inValue);
            return retVal.Body.@return;
        }

        ConsultarNfsePorRpsResponse Nfes.ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request)
        {
            return base.Channel.ConsultarNfsePorRps(request);
        }

        public string ConsultarNfsePorRps(string header, string parameters)
        {
            ConsultarNfsePorRpsRequest inValue = new ConsultarNfsePorRpsRequest(new ConsultarNfsePorRpsRequestBody(header, parameters));
            ConsultarNfsePorRpsResponse retVal = ((Nfes)(this)).ConsultarNfsePorRps(inValue);
            return retVal.Body.@return;
        }

        ConsultarLoteRpsResponse Nfes.ConsultarLoteRps(ConsultarLoteRpsRequest request)
        {
            return base.Channel.ConsultarLoteRps(request);
        }

        public string ConsultarLoteRps(string header, string parameters)
        {
            ConsultarLoteRpsRequest inValue = new ConsultarLoteRpsRequest(new ConsultarLoteRpsRequestBody(header, parameters));
            ConsultarLoteRpsResponse retVal = ((Nfes)(this)).ConsultarLoteRps(inValue);
            return retVal.Body.@return;
        }

        CancelarNfseResponse Nfes.CancelarNfse(CancelarNfseRequest request)
        {
            return base.Channel.CancelarNfse(request);
        }

        public string CancelarNfse(string header, string parameters)
        {
            // Cancellation follows the same wrap, call and unwrap steps. The result string is
            // returned as received, so whether the cancellation was accepted must be read from its
            // XML.
            CancelarNfseRequest inValue = new CancelarNfseRequest(new CancelarNfseRequestBody(header, parameters));
            CancelarNfseResponse retVal = ((Nfes)(this)).CancelarNfse(inValue);
            return retVal.Body.@return;
        }
    }

    /// <summary>
    /// IsWrapped false adds no operation wrapper, so the Body member itself is the first element of
    /// the SOAP body.
    /// </summary>
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class ConsultarLoteRpsRequest
    {
        /// <summary>
        /// Name and Namespace make that element &lt;ConsultarLoteRps&gt; in the nfse.xsd namespace.
        /// Renaming the field would not change the wire name, but changing these values would.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "ConsultarLoteRps", Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", Order = 0)]
        public ConsultarLoteRpsRequestBody Body;

        public ConsultarLoteRpsRequest()
        {
        }

        public ConsultarLoteRpsRequest(ConsultarLoteRpsRequestBody Body)
        {
            this.Body = Body;
        }
    }

    /// <summary>
    /// Namespace "" leaves the header and parameters child elements unqualified inside the
    /// qualified ConsultarLoteRps element.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class ConsultarLoteRpsRequestBody
    {
        /// <summary>
        /// EmitDefaultValue false drops a null header from the message instead of sending it as a
        /// nil element; Order 0 and 1 put header ahead of parameters.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string header;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 1)]
        public string parameters;

        public ConsultarLoteRpsRequestBody()
        {
        }

        public ConsultarLoteRpsRequestBody(string header, string parameters)
        {
            this.header = header;
            this.parameters = parameters;
        }
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class ConsultarLoteRpsResponse
    {
        /// <summary>
        /// The reply is read from &lt;ConsultarLoteRpsResponse&gt; in the nfse.xsd namespace to
        /// fill Body.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "ConsultarLoteRpsResponse", Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", Order = 0)]
        public ConsultarLoteRpsResponseBody Body;

        public ConsultarLoteRpsResponse()
        {
        }

        public ConsultarLoteRpsResponse(ConsultarLoteRpsResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class ConsultarLoteRpsResponseBody
    {
        /// <summary>
        /// The @ lets the C# keyword serve as a name, so the child element is named return.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string @return;

        public ConsultarLoteRpsResponseBody()
        {
        }

        public ConsultarLoteRpsResponseBody(string @return)
        {
            this.@return = @return;
        }
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class CancelarNfseRequest
    {
        /// <summary>
        /// The CancelarNfse request is built like the ConsultarLoteRps one: an element
        /// &lt;CancelarNfse&gt; in the nfse.xsd namespace holding unqualified header and
        /// parameters.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "CancelarNfse", Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", Order = 0)]
        public CancelarNfseRequestBody Body;

        public CancelarNfseRequest()
        {
        }

        public CancelarNfseRequest(CancelarNfseRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class CancelarNfseRequestBody
    {
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string header;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 1)]
        public string parameters;

        public CancelarNfseRequestBody()
        {
        }

        public CancelarNfseRequestBody(string header, string parameters)
        {
            this.header = header;
            this.parameters = parameters;
        }
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class CancelarNfseResponse
    {
        /// <summary>
        /// Read from &lt;CancelarNfseResponse&gt;; its return child becomes the string that
        /// CancelarNfse(string, string) gives back.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "CancelarNfseResponse", Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", Order = 0)]
        public CancelarNfseResponseBody Body;

        public CancelarNfseResponse()
        {
        }

        public CancelarNfseResponse(CancelarNfseResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class CancelarNfseResponseBody
    {
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string @return;

        public CancelarNfseResponseBody()
        {
        }

        public CancelarNfseResponseBody(string @return)
        {
            this.@return = @return;
        }
    }
}
