// SOAP proxy of the provider's NFS-e service (svcutil style): each operation sends the layout XML
// as one string and answers with the provider's XML.
namespace Jalritor.NFS_e.NFSe_Services_BHISS_1_0
{
    /// <summary>
    /// Every operation takes the header and data XML as two string parameters. It returns the text
    /// read from an element named outputXML. Because the XML travels as strings, it is escaped as
    /// text in the message.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://ws.bhiss.pbh.gov.br", ConfigurationName = "nfse")]
    public interface nfse
    {
        /// <summary>
        /// nfseCabecMsg holds the header XML and nfseDadosMsg the lot XML being sent.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://ws.bhiss.pbh.gov.br/RecepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "outputXML")]
        string RecepcionarLoteRps(string nfseCabecMsg, string nfseDadosMsg);

        /// <summary>
        /// Asks for the processing status of a lot. ConsultarLoteRps further down takes the same
        /// two strings but is a separate operation with its own action.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://ws.bhiss.pbh.gov.br/ConsultarSituacaoLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "outputXML")]
        string ConsultarSituacaoLoteRps(string nfseCabecMsg, string nfseDadosMsg);

        [System.ServiceModel.OperationContract(Action = "http://ws.bhiss.pbh.gov.br/ConsultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "outputXML")]
        string ConsultarNfsePorRps(string nfseCabecMsg, string nfseDadosMsg);

        [System.ServiceModel.OperationContract(Action = "http://ws.bhiss.pbh.gov.br/ConsultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "outputXML")]
        string ConsultarLoteRps(string nfseCabecMsg, string nfseDadosMsg);

        /// <summary>
        /// Cancellation uses the same header and data pair; here the data string holds the
        /// cancellation request.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://ws.bhiss.pbh.gov.br/CancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "outputXML")]
        string CancelarNfse(string nfseCabecMsg, string nfseDadosMsg);

    }

    public partial class nfseClient : System.ServiceModel.ClientBase<nfse>, nfse
    {
        /// <summary>
        /// The caller supplies both the binding and the endpoint address, so whatever transport
        /// security the service needs has to be set on that binding.
        /// </summary>
        public nfseClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        public string RecepcionarLoteRps(string nfseCabecMsg, string nfseDadosMsg)
        {
            // Passes the strings straight to the channel that ClientBase opens on first use.
            // Faults come back as exceptions, not as outputXML text.
            return base.Channel.RecepcionarLoteRps(nfseCabecMsg, nfseDadosMsg);
        }

        public string ConsultarSituacaoLoteRps(string nfseCabecMsg, string nfseDadosMsg)
        {
            return base.Channel.ConsultarSituacaoLoteRps(nfseCabecMsg, nfseDadosMsg);
        }

        public string ConsultarNfsePorRps(string nfseCabecMsg, string nfseDadosMsg)
        {
            return base.Channel.ConsultarNfsePorRps(nfseCabecMsg, nfseDadosMsg);
        }

        public string ConsultarLoteRps(string nfseCabecMsg, string nfseDadosMsg)
        {
            return base.Channel.ConsultarLoteRps(nfseCabecMsg, nfseDadosMsg);
        }

        public string CancelarNfse(string nfseCabecMsg, string nfseDadosMsg)
        {
            return base.Channel.CancelarNfse(nfseCabecMsg, nfseDadosMsg);
        }

    }
}
