// SOAP proxy of the provider's ABRASF service (svcutil style): each operation sends the header
// (nfseCabecMsg) and the signed layout XML (nfseDadosMsg) and answers with the layout XML in "return".
namespace Jalritor.NFS_e.NFSe_Services_Betha_2_02
{
    /// <summary>
    /// Each operation takes a request object that wraps two strings and returns a response holding
    /// one string. The message contracts below, not these signatures, decide the element names on
    /// the wire.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://www.betha.com.br/e-nota-contribuinte-ws", ConfigurationName = "NfseWS")]
    public interface NfseWS
    {
        /// <summary>
        /// RecepcionarLoteRps sends a lot; the other three operations below use the same request
        /// and response shape.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        RecepcionarLoteRpsResponse RecepcionarLoteRps(RecepcionarLoteRps request);

        [System.ServiceModel.OperationContract(Action = "", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarLoteRpsResponse ConsultarLoteRps(ConsultarLoteRps request);

        [System.ServiceModel.OperationContract(Action = "", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRps request);

        [System.ServiceModel.OperationContract(Action = "", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        CancelarNfseResponse CancelarNfse(CancelarNfse request);

    }

    [System.ServiceModel.MessageContract(WrapperName = "RecepcionarLoteRps", WrapperNamespace = "http://www.betha.com.br/e-nota-contribuinte-ws", IsWrapped = true)]
    public partial class RecepcionarLoteRps
    {
        /// <summary>
        /// Namespace "" writes nfseCabecMsg unqualified inside the wrapper, which is in the Betha
        /// namespace. Order 0 places it before nfseDadosMsg.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        /// <summary>
        /// The layout XML is carried as a string, so it is escaped as text in the body. Order 1
        /// keeps it after the header.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "RecepcionarLoteRpsResponse", WrapperNamespace = "http://www.betha.com.br/e-nota-contribuinte-ws", IsWrapped = true)]
    public partial class RecepcionarLoteRpsResponse
    {
        /// <summary>
        /// The @ only escapes the C# keyword; the element read from the reply is named return,
        /// unqualified, inside RecepcionarLoteRpsResponse.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string @return;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarLoteRps", WrapperNamespace = "http://www.betha.com.br/e-nota-contribuinte-ws", IsWrapped = true)]
    public partial class ConsultarLoteRps
    {
        /// <summary>
        /// ConsultarLoteRps repeats the request shape: header at Order 0, data at Order 1, both
        /// unqualified.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarLoteRpsResponse", WrapperNamespace = "http://www.betha.com.br/e-nota-contribuinte-ws", IsWrapped = true)]
    public partial class ConsultarLoteRpsResponse
    {
        /// <summary>
        /// The lot query answer arrives as XML text in this one string.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string @return;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfsePorRps", WrapperNamespace = "http://www.betha.com.br/e-nota-contribuinte-ws", IsWrapped = true)]
    public partial class ConsultarNfsePorRps
    {
        /// <summary>
        /// ConsultarNfsePorRps repeats the request shape: header at Order 0, data at Order 1, both
        /// unqualified.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfsePorRpsResponse", WrapperNamespace = "http://www.betha.com.br/e-nota-contribuinte-ws", IsWrapped = true)]
    public partial class ConsultarNfsePorRpsResponse
    {
        /// <summary>
        /// The NFS-e found for the RPS is returned as XML text in this field.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string @return;
    }

    [System.ServiceModel.MessageContract(WrapperName = "CancelarNfse", WrapperNamespace = "http://www.betha.com.br/e-nota-contribuinte-ws", IsWrapped = true)]
    public partial class CancelarNfse
    {
        /// <summary>
        /// For cancellation, nfseDadosMsg carries the cancellation request XML and this field
        /// carries the header.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "CancelarNfseResponse", WrapperNamespace = "http://www.betha.com.br/e-nota-contribuinte-ws", IsWrapped = true)]
    public partial class CancelarNfseResponse
    {
        /// <summary>
        /// The cancellation answer arrives as XML text in this field and has to be parsed by the
        /// caller.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string @return;
    }

    public partial class NfseWSClient : System.ServiceModel.ClientBase<NfseWS>, NfseWS
    {
        /// <summary>
        /// The caller supplies the binding and endpoint address; no configuration name is used by
        /// this constructor.
        /// </summary>
        public NfseWSClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        public RecepcionarLoteRpsResponse RecepcionarLoteRps(RecepcionarLoteRps request)
        {
            // The request object is passed through unchanged. A caller fills nfseCabecMsg and
            // nfseDadosMsg and then reads @return from the result.
            return base.Channel.RecepcionarLoteRps(request);
        }

        public ConsultarLoteRpsResponse ConsultarLoteRps(ConsultarLoteRps request)
        {
            // Like the others, a SOAP fault from the service arrives as an exception thrown from
            // this call.
            return base.Channel.ConsultarLoteRps(request);
        }

        public ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRps request)
        {
            return base.Channel.ConsultarNfsePorRps(request);
        }

        public CancelarNfseResponse CancelarNfse(CancelarNfse request)
        {
            return base.Channel.CancelarNfse(request);
        }

    }
}
