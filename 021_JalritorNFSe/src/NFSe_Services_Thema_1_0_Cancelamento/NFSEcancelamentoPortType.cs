// Service contract and messages of the provider's cancellation service (svcutil style), as its client calls them.
namespace Jalritor.NFS_e.NFSe_Services_Thema_1_0_Cancelamento
{
    [System.ServiceModel.ServiceContract(Namespace = "http://server.nfse.thema.inf.br", ConfigurationName = "NFSEcancelamentoPortType")]
    public interface NFSEcancelamentoPortType
    {
        /// <summary>
        /// Action urn:cancelarNfse is sent as the SOAP action. XmlSerializerFormat makes
        /// XmlSerializer read and write the message classes below, and SupportFaults has it read
        /// fault details as well.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "urn:cancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        cancelarNfseResponse cancelarNfse(cancelarNfseRequest request);
    }

    [System.ServiceModel.MessageContract(WrapperName = "cancelarNfse", WrapperNamespace = "http://server.nfse.thema.inf.br", IsWrapped = true)]
    public partial class cancelarNfseRequest
    {
        /// <summary>
        /// The whole request XML goes as text in one xml element inside the cancelarNfse wrapper,
        /// so it is escaped on the wire rather than nested as child elements.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://server.nfse.thema.inf.br", Order = 0)]
        public string xml;
    }

    [System.ServiceModel.MessageContract(WrapperName = "cancelarNfseResponse", WrapperNamespace = "http://server.nfse.thema.inf.br", IsWrapped = true)]
    public partial class cancelarNfseResponse
    {
        /// <summary>
        /// The reply's return element inside cancelarNfseResponse is read back as a plain string.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://server.nfse.thema.inf.br", Order = 0)]
        public string @return;
    }
}
