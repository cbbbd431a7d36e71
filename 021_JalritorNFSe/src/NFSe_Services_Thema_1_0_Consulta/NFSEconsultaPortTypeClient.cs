// SOAP proxy of the provider's NFS-e service (svcutil style): each operation sends the layout XML
// as one string and answers with the provider's XML.
namespace Jalritor.NFS_e.NFSe_Services_Thema_1_0_Consulta
{
    /// <summary>
    /// The contract namespace qualifies the operation wrappers. ConfigurationName
    /// NFSEconsultaPortType is the contract name the configuration-based constructor matches
    /// endpoints against.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://server.nfse.thema.inf.br", ConfigurationName = "NFSEconsultaPortType")]
    public interface NFSEconsultaPortType
    {
        /// <summary>
        /// Each operation carries its own Action URI. MessageParameter names the reply element
        /// return instead of WCF's default consultarSituacaoLoteRpsResult, so the proxy reads the
        /// reply's return element.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://server.nfse.thema.inf.br/consultarSituacaoLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string consultarSituacaoLoteRps(string xml);

        [System.ServiceModel.OperationContract(Action = "http://server.nfse.thema.inf.br/consultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string consultarNfsePorRps(string xml);

        /// <summary>
        /// Same string-in, string-out shape; the xml argument is serialized as one escaped text
        /// element.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://server.nfse.thema.inf.br/consultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string consultarLoteRps(string xml);

    }

    public partial class NFSEconsultaPortTypeClient : System.ServiceModel.ClientBase<NFSEconsultaPortType>, NFSEconsultaPortType
    {
        /// <summary>
        /// Binding and address are supplied in code, so nothing is read from configuration.
        /// </summary>
        public NFSEconsultaPortTypeClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// Looks up the named endpoint in the application's configuration and replaces its address
        /// with remoteAddress.
        /// </summary>
        public NFSEconsultaPortTypeClient(string endpointConfigurationName, string remoteAddress) : base(endpointConfigurationName, remoteAddress)
        {
        }

        /// <summary>
        /// Calls pass straight to the channel with no wrapping, since the contract itself is
        /// written in plain strings.
        /// </summary>
        public string consultarSituacaoLoteRps(string xml)
        {
            return base.Channel.consultarSituacaoLoteRps(xml);
        }

        public string consultarNfsePorRps(string xml)
        {
            return base.Channel.consultarNfsePorRps(xml);
        }

        public string consultarLoteRps(string xml)
        {
            return base.Channel.consultarLoteRps(xml);
        }

    }
}
