// Service contract and client of the provider's NFS-e web service (svcutil style, rpc), as its Transmissao calls it:
// each V3 operation takes the header and the request XML as text and answers with the result XML as text.
namespace Jalritor.NFS_e.NFSe_Services_Ginfes_1_0
{
    [System.ServiceModel.ServiceContractAttribute(Namespace = "http://producao.ginfes.com.br", ConfigurationName = "ServiceGinfesImpl")]
    public interface ServiceGinfesImpl
    {
        /// <summary>
        /// Action is empty, so the SOAPAction is empty for every operation. Only the body element
        /// name, e.g. RecepcionarLoteRpsV3, tells one operation from another.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style = System.ServiceModel.OperationFormatStyle.Rpc, Use = System.ServiceModel.OperationFormatUse.Encoded)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        string RecepcionarLoteRpsV3(string arg0, string arg1);

        [System.ServiceModel.OperationContractAttribute(Action = "", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style = System.ServiceModel.OperationFormatStyle.Rpc, Use = System.ServiceModel.OperationFormatUse.Encoded)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        string ConsultarLoteRpsV3(string arg0, string arg1);

        [System.ServiceModel.OperationContractAttribute(Action = "", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style = System.ServiceModel.OperationFormatStyle.Rpc, Use = System.ServiceModel.OperationFormatUse.Encoded)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        string ConsultarNfsePorRpsV3(string arg0, string arg1);

        /// <summary>
        /// ConsultarSituacaoLoteRpsV3 takes the same two strings. In RPC style the parameter names
        /// arg0 and arg1 become the part element names, so renaming them changes the request on the
        /// wire.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style = System.ServiceModel.OperationFormatStyle.Rpc, Use = System.ServiceModel.OperationFormatUse.Encoded)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        string ConsultarSituacaoLoteRpsV3(string arg0, string arg1);

        [System.ServiceModel.OperationContractAttribute(Action = "", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style = System.ServiceModel.OperationFormatStyle.Rpc, Use = System.ServiceModel.OperationFormatUse.Encoded)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        string CancelarNfseV3(string arg0, string arg1);
    }

    /// <summary>
    /// Combines the contract with IClientChannel, so a channel built for it can also be opened,
    /// closed and given timeouts directly.
    /// </summary>
    public interface ServiceGinfesImplChannel : ServiceGinfesImpl, System.ServiceModel.IClientChannel
    {
    }

    public partial class ServiceGinfesImplClient : System.ServiceModel.ClientBase<ServiceGinfesImpl>, ServiceGinfesImpl
    {
        /// <summary>
        /// The caller supplies the binding and the endpoint; no configuration is read.
        /// </summary>
        public ServiceGinfesImplClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// Each client method passes both strings to the channel unchanged and returns the return
        /// part as a string. Nothing is parsed here.
        /// </summary>
        public string RecepcionarLoteRpsV3(string arg0, string arg1)
        {
            return base.Channel.RecepcionarLoteRpsV3(arg0, arg1);
        }

        public string ConsultarLoteRpsV3(string arg0, string arg1)
        {
            return base.Channel.ConsultarLoteRpsV3(arg0, arg1);
        }

        public string ConsultarNfsePorRpsV3(string arg0, string arg1)
        {
            return base.Channel.ConsultarNfsePorRpsV3(arg0, arg1);
        }

        public string ConsultarSituacaoLoteRpsV3(string arg0, string arg1)
        {
            return base.Channel.ConsultarSituacaoLoteRpsV3(arg0, arg1);
        }

        public string CancelarNfseV3(string arg0, string arg1)
        {
            // Cancellation goes through the same path, and a SOAP fault from the service surfaces
            // as an exception from this call.
            return base.Channel.CancelarNfseV3(arg0, arg1);
        }
    }
}
