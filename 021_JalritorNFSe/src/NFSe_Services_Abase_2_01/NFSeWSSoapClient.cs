// SOAP proxy of the provider's NFS-e service (svcutil style): each operation sends the layout XML
// as one string and answers with the provider's XML.
namespace Jalritor.NFS_e.NFSe_Services_Abase_2_01
{
    /// <summary>
    /// Each operation has its own SOAPAction, and its reply is read from an element named return.
    /// Both arguments are plain strings, so the layout XML in msg is escaped as text inside the
    /// SOAP body instead of being nested as elements.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://nfse.abase.com.br/NFSeWS", ConfigurationName = "NFSeWSSoap")]
    public interface NFSeWSSoap
    {
        /// <summary>
        /// cabec carries the header XML and msg the lot XML, both built by the caller; the
        /// service's answer comes back as one XML string.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abase.com.br/NFSeWS/RecepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string RecepcionarLoteRps(string cabec, string msg);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abase.com.br/NFSeWS/ConsultaLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string ConsultaLoteRps(string cabec, string msg);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abase.com.br/NFSeWS/ConsultaNfseRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string ConsultaNfseRps(string cabec, string msg);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abase.com.br/NFSeWS/CancelaNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string CancelaNfse(string cabec, string msg);

    }

    public partial class NFSeWSSoapClient : System.ServiceModel.ClientBase<NFSeWSSoap>, NFSeWSSoap
    {
        /// <summary>
        /// Binding and endpoint come from code, so no configuration section is read.
        /// </summary>
        public NFSeWSSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// Loads the endpoint configuration named endpointConfigurationName and replaces its
        /// address with remoteAddress.
        /// </summary>
        public NFSeWSSoapClient(string endpointConfigurationName, string remoteAddress) : base(endpointConfigurationName, remoteAddress)
        {
        }

        public string RecepcionarLoteRps(string cabec, string msg)
        {
            // ClientBase opens the channel on first use. A SOAP fault from the service surfaces
            // here as an exception rather than as a returned string.
            return base.Channel.RecepcionarLoteRps(cabec, msg);
        }

        public string ConsultaLoteRps(string cabec, string msg)
        {
            return base.Channel.ConsultaLoteRps(cabec, msg);
        }

        public string ConsultaNfseRps(string cabec, string msg)
        {
            return base.Channel.ConsultaNfseRps(cabec, msg);
        }

        public string CancelaNfse(string cabec, string msg)
        {
            return base.Channel.CancelaNfse(cabec, msg);
        }

    }
}
