// SOAP proxy of the provider's NFS-e service (svcutil style): each operation sends the layout XML
// as one string and answers with the provider's XML.
namespace Jalritor.NFS_e.NFSe_Services_DBSeller_2_04
{
    [System.ServiceModel.ServiceContract(Namespace = "http://nfse.abrasf.org.br", ConfigurationName = "DBSellerPort")]
    public interface DBSellerPort
    {
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/RecepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string RecepcionarLoteRps(string xml);

        /// <summary>
        /// The lot query has the same shape: the xml parameter goes out as one element inside the
        /// ConsultarLoteRps wrapper in the ABRASF namespace.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string ConsultarLoteRps(string xml);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string ConsultarNfsePorRps(string xml);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/CancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameter(Name = "return")]
        string CancelarNfse(string xml);

    }

    public partial class DBSellerPortClient : System.ServiceModel.ClientBase<DBSellerPort>, DBSellerPort
    {
        /// <summary>
        /// The caller supplies the binding and the address, so no configuration file entry is read.
        /// </summary>
        public DBSellerPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// Each client method only forwards to the channel that ClientBase opens on first use. SOAP
        /// faults and transport errors reach the caller unchanged.
        /// </summary>
        public string RecepcionarLoteRps(string xml)
        {
            return base.Channel.RecepcionarLoteRps(xml);
        }

        public string ConsultarLoteRps(string xml)
        {
            return base.Channel.ConsultarLoteRps(xml);
        }

        public string ConsultarNfsePorRps(string xml)
        {
            return base.Channel.ConsultarNfsePorRps(xml);
        }

        public string CancelarNfse(string xml)
        {
            // No check is made on the xml string before it is sent, so any validation of the
            // layout has to happen before this call.
            return base.Channel.CancelarNfse(xml);
        }

    }
}
