// Service contract and client of the provider's NFS-e web service (svcutil style), as its Transmissao calls it:
// each operation takes the header (cabec) and the signed request (msg) as text and answers with the result XML as text.
namespace Jalritor.NFS_e.NFSe_Services_WebISS_1_0
{
    /// <summary>
    /// The contract uses the tempuri namespace, and each Action below is built as that namespace,
    /// then INfseServices/, then the operation name.
    /// </summary>
    [System.ServiceModel.ServiceContractAttribute(Namespace = "http://tempuri.org/", ConfigurationName = "INfseServices")]
    public interface INfseServices
    {
        /// <summary>
        /// XmlSerializerFormat serializes cabec and msg as two sibling elements in that order.
        /// MessageParameter makes the proxy read the reply from RecepcionarLoteRpsResult.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/INfseServices/RecepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "RecepcionarLoteRpsResult")]
        string RecepcionarLoteRps(string cabec, string msg);

        /// <summary>
        /// Each remaining operation follows the same pattern, with its reply element named after
        /// the operation plus Result.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/INfseServices/ConsultarSituacaoLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "ConsultarSituacaoLoteRpsResult")]
        string ConsultarSituacaoLoteRps(string cabec, string msg);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/INfseServices/ConsultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "ConsultarNfsePorRpsResult")]
        string ConsultarNfsePorRps(string cabec, string msg);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/INfseServices/ConsultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "ConsultarLoteRpsResult")]
        string ConsultarLoteRps(string cabec, string msg);

        /// <summary>
        /// CancelarNfse answers in CancelarNfseResult, and that text is what the proxy returns.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/INfseServices/CancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "CancelarNfseResult")]
        string CancelarNfse(string cabec, string msg);
    }

    /// <summary>
    /// The contract plus IClientChannel is the shape a ChannelFactory can produce for callers who
    /// open and close the channel themselves.
    /// </summary>
    public interface INfseServicesChannel : INfseServices, System.ServiceModel.IClientChannel
    {
    }

    public partial class NfseServicesClient : System.ServiceModel.ClientBase<INfseServices>, INfseServices
    {
        /// <summary>
        /// The only constructor: binding and address come from the caller, and no configuration
        /// section is read.
        /// </summary>
        public NfseServicesClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// Pass-through: both strings go to the channel and the result element's text comes back
        /// unparsed.
        /// </summary>
        public string RecepcionarLoteRps(string cabec, string msg)
        {
            return base.Channel.RecepcionarLoteRps(cabec, msg);
        }

        public string ConsultarSituacaoLoteRps(string cabec, string msg)
        {
            return base.Channel.ConsultarSituacaoLoteRps(cabec, msg);
        }

        public string ConsultarNfsePorRps(string cabec, string msg)
        {
            return base.Channel.ConsultarNfsePorRps(cabec, msg);
        }

        public string ConsultarLoteRps(string cabec, string msg)
        {
            return base.Channel.ConsultarLoteRps(cabec, msg);
        }

        public string CancelarNfse(string cabec, string msg)
        {
            // The reply text is returned unchanged, so whether the cancellation succeeded or was
            // rejected has to be read from its XML.
            return base.Channel.CancelarNfse(cabec, msg);
        }
    }
}
