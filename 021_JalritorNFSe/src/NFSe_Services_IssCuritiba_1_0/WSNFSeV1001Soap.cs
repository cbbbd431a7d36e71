// Service contract of the provider's NFS-e web service, as its client calls it (svcutil style).
namespace Jalritor.NFS_e.NFSe_Services_IssCuritiba_1_0
{
    /// <summary>
    /// ConfigurationName is the contract name a configured client endpoint must name. The namespace
    /// is the one the service's messages use.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://www.e-governeapps2.com.br/", ConfigurationName = "WSNFSeV1001Soap")]
    public interface WSNFSeV1001Soap
    {
        /// <summary>
        /// Action is sent as the SOAP action of the request. With ReplyAction "*", the client
        /// accepts a reply whatever its action. XmlSerializerFormat makes WCF use XmlSerializer for
        /// the message documents, and SupportFaults extends that to fault details.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/CancelarLoteNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        CancelarLoteNfseResposta CancelarLoteNfse(CancelarLoteNfseEnvio CancelarLoteNfseEnvio);

        /// <summary>
        /// The Task overload is matched by name with the synchronous method as the same operation,
        /// so its Action string must stay equal to the synchronous one.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/CancelarLoteNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<CancelarLoteNfseResposta> CancelarLoteNfseAsync(CancelarLoteNfseEnvio CancelarLoteNfseEnvio);

        /// <summary>
        /// Same shape as CancelarLoteNfse, for cancelling a lot of RPS.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/CancelarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        CancelarLoteRpsResposta CancelarLoteRps(CancelarLoteRpsEnvio CancelarLoteRpsEnvio);

        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/CancelarLoteRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<CancelarLoteRpsResposta> CancelarLoteRpsAsync(CancelarLoteRpsEnvio CancelarLoteRpsEnvio);

        /// <summary>
        /// The operation is named RecepcionarLoteRps, but its messages are EnviarLoteRpsEnvio and
        /// EnviarLoteRpsResposta.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/RecepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        EnviarLoteRpsResposta RecepcionarLoteRps(EnviarLoteRpsEnvio EnviarLoteRpsEnvio);

        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/RecepcionarLoteRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<EnviarLoteRpsResposta> RecepcionarLoteRpsAsync(EnviarLoteRpsEnvio EnviarLoteRpsEnvio);

        /// <summary>
        /// Sends a ConsultarSituacaoLoteRpsEnvio and returns a ConsultarSituacaoLoteRpsResposta.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/ConsultarSituacaoLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarSituacaoLoteRpsResposta ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRpsEnvio ConsultarSituacaoLoteRpsEnvio);

        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/ConsultarSituacaoLoteRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<ConsultarSituacaoLoteRpsResposta> ConsultarSituacaoLoteRpsAsync(ConsultarSituacaoLoteRpsEnvio ConsultarSituacaoLoteRpsEnvio);

        /// <summary>
        /// The action is ConsultarNfsePorRps, while the message types are named
        /// ConsultarNfseRpsEnvio and ConsultarNfseRpsResposta.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/ConsultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfseRpsResposta ConsultarNfsePorRps(ConsultarNfseRpsEnvio ConsultarNfseRpsEnvio);

        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/ConsultarNfsePorRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<ConsultarNfseRpsResposta> ConsultarNfsePorRpsAsync(ConsultarNfseRpsEnvio ConsultarNfseRpsEnvio);

        /// <summary>
        /// Sends a ConsultarNfseEnvio and returns a ConsultarNfseResposta.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/ConsultarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfseResposta ConsultarNfse(ConsultarNfseEnvio ConsultarNfseEnvio);

        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/ConsultarNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<ConsultarNfseResposta> ConsultarNfseAsync(ConsultarNfseEnvio ConsultarNfseEnvio);

        /// <summary>
        /// Sends a ConsultarLoteRpsEnvio and returns a ConsultarLoteRpsResposta.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/ConsultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarLoteRpsResposta ConsultarLoteRps(ConsultarLoteRpsEnvio ConsultarLoteRpsEnvio);

        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/ConsultarLoteRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<ConsultarLoteRpsResposta> ConsultarLoteRpsAsync(ConsultarLoteRpsEnvio ConsultarLoteRpsEnvio);

        /// <summary>
        /// Sends a CancelarNfseEnvio and returns a CancelarNfseResposta.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/CancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        CancelarNfseResposta CancelarNfse(CancelarNfseEnvio CancelarNfseEnvio);

        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/CancelarNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<CancelarNfseResposta> CancelarNfseAsync(CancelarNfseEnvio CancelarNfseEnvio);

        /// <summary>
        /// Takes the XML as a plain string rather than a typed document, and answers with a
        /// ListaMensagemRetorno.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/ValidarXml", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ListaMensagemRetorno ValidarXml(string xml);

        /// <summary>
        /// Task form of ValidarXml, under the same Action.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/ValidarXml", ReplyAction = "*")]
        System.Threading.Tasks.Task<ListaMensagemRetorno> ValidarXmlAsync(string xml);

        /// <summary>
        /// Both arguments and the answer are plain strings, so the caller builds the XML and parses
        /// the reply itself. Here metodo is passed through unchanged.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/RecepcionarXml", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string RecepcionarXml(string metodo, string xml);

        /// <summary>
        /// Task form of RecepcionarXml. Its Action must stay equal to the synchronous one.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://www.e-governeapps2.com.br/RecepcionarXml", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> RecepcionarXmlAsync(string metodo, string xml);

    }
}
