// SOAP proxy of the provider's NFS-e service (svcutil style): each operation sends the layout XML
// as one string and answers with the provider's XML.
namespace Jalritor.NFS_e.NFSe_Services_Thema_1_0_Remessa
{
    [System.ServiceModel.ServiceContract(Namespace = "http://server.nfse.thema.inf.br", ConfigurationName = "NFSEremessaPortType")]
    public interface NFSEremessaPortType
    {
        /// <summary>
        /// recepcionarLoteRpsLimitado is the only operation of this contract. The batch XML goes
        /// out as one escaped string, and the reply is read from the return element.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://server.nfse.thema.inf.br/recepcionarLoteRpsLimitado", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string recepcionarLoteRpsLimitado(string xml);

    }

    public partial class NFSEremessaPortTypeClient : System.ServiceModel.ClientBase<NFSEremessaPortType>, NFSEremessaPortType
    {
        /// <summary>
        /// Takes binding and address from the caller instead of from configuration.
        /// </summary>
        public NFSEremessaPortTypeClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// Reads the named endpoint from configuration but sends to remoteAddress instead of the
        /// configured address.
        /// </summary>
        public NFSEremessaPortTypeClient(string endpointConfigurationName, string remoteAddress) : base(endpointConfigurationName, remoteAddress)
        {
        }

        /// <summary>
        /// Forwards the string to the channel and returns the reply text unchanged.
        /// </summary>
        public string recepcionarLoteRpsLimitado(string xml)
        {
            return base.Channel.recepcionarLoteRpsLimitado(xml);
        }

    }
}
