/*
 * Gives the program a client for a remote SOAP service with two operations, ConsultarNfsePorRps
 * and GerarNfse, each taking two strings and replying with one XML string. Callers hand a header
 * string and a data string to nfseClient. Its overloads pack the strings into a request message,
 * pass it through the nfse interface to the channel that ClientBase supplies, and unwrap the
 * reply. The message classes fix the SOAP body: a wrapper element named as in WrapperName, in the
 * service namespace, holding unqualified child elements in a set order. Request, reply and
 * interface attributes must stay in step, or the service will not match the messages.
 */
namespace Jalritor.NFS_e.NFSe_Services_Megasoft_2_02 {
    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorRpsRequest", WrapperNamespace="http://ws.megasoftarrecadanet.com.br", IsWrapped=true)]
    public class ConsultarNfsePorRpsRequest {
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public string nfseCabecMsg;
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=1)]
        public string nfseDadosMsg;
        
        /// <remarks/>
        public ConsultarNfsePorRpsRequest() {
        }
        
        /// <remarks/>
        public ConsultarNfsePorRpsRequest(string nfseCabecMsg, string nfseDadosMsg) : 
                base() {
            // The two-argument constructor is an alternative to setting the fields after the
            // default constructor. The client overloads use the default constructor, so both paths
            // must fill the same two fields.
            this.nfseCabecMsg = nfseCabecMsg;
            // nfseDadosMsg is serialized as the second body element because of its Order=1, after
            // nfseCabecMsg at Order=0. The attribute fixes the order, not the position of the
            // field in the class.
            this.nfseDadosMsg = nfseDadosMsg;
        }
    }
    
    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ConsultarNfsePorRpsResponse", WrapperNamespace="http://ws.megasoftarrecadanet.com.br", IsWrapped=true)]
    public class ConsultarNfsePorRpsResponse {
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public string outputXML;
        
        /// <remarks/>
        public ConsultarNfsePorRpsResponse() {
        }
        
        /// <remarks/>
        public ConsultarNfsePorRpsResponse(string outputXML) {
            // outputXML is the only body member of the reply wrapper, so the whole result comes
            // back as one string that callers must parse themselves.
            this.outputXML = outputXML;
        }
    }

    /// <summary>
    /// Has the same shape as ConsultarNfsePorRpsRequest but its own wrapper name, which is what
    /// distinguishes the two requests in the SOAP body.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarNfseRequest", WrapperNamespace="http://ws.megasoftarrecadanet.com.br", IsWrapped=true)]
    public class GerarNfseRequest {
        
        /// <summary>
        /// Namespace="" makes this child element unqualified even though its wrapper sits in the
        /// service namespace. Changing it would change the element name the service receives.
        /// </summary>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public string nfseCabecMsg;
        
        /// <summary>
        /// Order=1 keeps the data element after the header element in the serialized body.
        /// </summary>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=1)]
        public string nfseDadosMsg;
        
        /// <summary>
        /// The client overloads create the request through this constructor and then set both
        /// fields one by one.
        /// </summary>
        public GerarNfseRequest() {
        }

        /// <remarks/>
        public GerarNfseRequest(string nfseCabecMsg, string nfseDadosMsg) {
            this.nfseCabecMsg = nfseCabecMsg;
            this.nfseDadosMsg = nfseDadosMsg;
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GerarNfseResponse", WrapperNamespace="http://ws.megasoftarrecadanet.com.br", IsWrapped=true)]
    public class GerarNfseResponse {
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="", Order=0)]
        public string outputXML;
        
        /// <remarks/>
        public GerarNfseResponse() {
        }
        
        /// <remarks/>
        public GerarNfseResponse(string outputXML) {
            // As with the query reply, the single outputXML string carries the service's entire
            // answer.
            this.outputXML = outputXML;
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ServiceModel.ServiceContractAttribute(Namespace="http://ws.megasoftarrecadanet.com.br")]
    public interface nfse {
        
        // CODEGEN: Gerando o contrato de mensagem, pois o nome de elemento ConsultarNfsePorRpsRequest da mensagem não é o padrão.
        /// <remarks/>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://ws.megasoftarrecadanet.com.br/ConsultarNfsePorRps", ReplyAction="*")]
        [global::System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request);
        
        /// <remarks/>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://ws.megasoftarrecadanet.com.br/ConsultarNfsePorRps", ReplyAction="*")]
        global::System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(ConsultarNfsePorRpsRequest request);
        
        // CODEGEN: Gerando o contrato de mensagem, pois o nome de elemento GerarNfseRequest da mensagem não é o padrão.
        /// <remarks/>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://ws.megasoftarrecadanet.com.br/GerarNfse", ReplyAction="*")]
        [global::System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        GerarNfseResponse GerarNfse(GerarNfseRequest request);
        
        /// <remarks/>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://ws.megasoftarrecadanet.com.br/GerarNfse", ReplyAction="*")]
        global::System.Threading.Tasks.Task<GerarNfseResponse> GerarNfseAsync(GerarNfseRequest request);
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public class nfseClient : System.ServiceModel.ClientBase<nfse>, nfse {
        
        /// <remarks/>
        public nfseClient() {
        }
        
        /// <remarks/>
        public nfseClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        /// <remarks/>
        public nfseClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        /// <remarks/>
        public nfseClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        /// <remarks/>
        public nfseClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        /// <summary>
        /// The explicit implementation keeps the message-typed operation off nfseClient's public
        /// surface. It is reached only through an nfse reference, as the string overloads do.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfsePorRpsResponse nfse.ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request) {
            // base.Channel is the proxy ClientBase builds from the binding and endpoint given to
            // the constructor. Serialization, transport and fault handling happen there, and SOAP
            // faults surface as exceptions thrown from this call.
            return base.Channel.ConsultarNfsePorRps(request);
        }

        /// <remarks/>
        public string ConsultarNfsePorRps(string nfseCabecMsg, string nfseDadosMsg) {
            // The request is built field by field; this gives the same message as the two-argument
            // constructor.
            ConsultarNfsePorRpsRequest inValue = new ConsultarNfsePorRpsRequest();
            inValue.nfseCabecMsg = nfseCabecMsg;
            inValue.nfseDadosMsg = nfseDadosMsg;
            // The cast to nfse is needed because the message-typed method is implemented
            // explicitly and is not visible on this class otherwise.
            ConsultarNfsePorRpsResponse retVal = ((nfse)(this)).ConsultarNfsePorRps(inValue);
            // Only the outputXML string is handed back; the response wrapper is discarded.
            return retVal.outputXML;
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> nfse.ConsultarNfsePorRpsAsync(ConsultarNfsePorRpsRequest request) {
            // The Task-returning contract method shares its Action with the synchronous one, so
            // the service sees the same operation either way.
            return base.Channel.ConsultarNfsePorRpsAsync(request);
        }
        
        /// <summary>
        /// Unlike the synchronous overload, this returns a Task of the whole response wrapper, so
        /// callers read outputXML themselves after awaiting.
        /// </summary>
        public global::System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(string nfseCabecMsg, string nfseDadosMsg) {
            ConsultarNfsePorRpsRequest inValue = new ConsultarNfsePorRpsRequest();
            inValue.nfseCabecMsg = nfseCabecMsg;
            inValue.nfseDadosMsg = nfseDadosMsg;
            // The Task from the channel is returned as is, without awaiting it here, so its
            // failures reach the caller through that Task.
            return ((nfse)(this)).ConsultarNfsePorRpsAsync(inValue);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        GerarNfseResponse nfse.GerarNfse(GerarNfseRequest request) {
            // Forwards GerarNfse to the channel exactly as the query operation does.
            return base.Channel.GerarNfse(request);
        }
        
        /// <remarks/>
        public string GerarNfse(string nfseCabecMsg, string nfseDadosMsg) {
            // Builds the GerarNfse request field by field, the same way as for the query.
            GerarNfseRequest inValue = new GerarNfseRequest();
            inValue.nfseCabecMsg = nfseCabecMsg;
            inValue.nfseDadosMsg = nfseDadosMsg;
            // Goes through the nfse cast to reach the explicit message-typed GerarNfse.
            GerarNfseResponse retVal = ((nfse)(this)).GerarNfse(inValue);
            // Returns only the reply's XML string.
            return retVal.outputXML;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::System.Threading.Tasks.Task<GerarNfseResponse> nfse.GerarNfseAsync(GerarNfseRequest request) {
            // Async counterpart of GerarNfse, sharing its Action.
            return base.Channel.GerarNfseAsync(request);
        }
        
        /// <remarks/>
        public global::System.Threading.Tasks.Task<GerarNfseResponse> GerarNfseAsync(string nfseCabecMsg, string nfseDadosMsg) {
            // Packs the two strings just as the synchronous GerarNfse overload does.
            GerarNfseRequest inValue = new GerarNfseRequest();
            inValue.nfseCabecMsg = nfseCabecMsg;
            inValue.nfseDadosMsg = nfseDadosMsg;
            // Returns the channel's Task of the full GerarNfseResponse without awaiting it,
            // leaving the outputXML unwrapping to the caller.
            return ((nfse)(this)).GerarNfseAsync(inValue);
        }
    }
}
