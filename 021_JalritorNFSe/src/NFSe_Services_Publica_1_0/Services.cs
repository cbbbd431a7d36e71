// Service contract of the provider's NFS-e web service, as its client calls it (svcutil style).
namespace Jalritor.NFS_e.NFSe_Services_Publica_1_0
{
    /// <summary>
    /// ConfigurationName "Services" is the contract name WCF looks for in a client endpoint's
    /// configuration to bind this interface, and the Namespace becomes the XML namespace of each
    /// operation's wrapper element in the SOAP body.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://service.nfse.integracao.ws.publica/", ConfigurationName = "Services")]
    public interface Services
    {
        /// <summary>
        /// All operations here share one shape. The whole request document goes in as a single
        /// string, carried as escaped text in an element named XML inside the operation's wrapper,
        /// and the reply text comes back as the return value. The Action string is sent as the SOAP
        /// action, and ReplyAction "*" lets the client accept a reply with any action.
        /// XmlSerializerFormat with SupportFaults makes messages and fault details go through
        /// XmlSerializer.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/CancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string CancelarNfse(string XML);

        /// <summary>
        /// Same string-in, string-out shape as CancelarNfse. The caller builds and parses the
        /// documents, since this contract only moves text.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/RecepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string RecepcionarLoteRps(string XML);

        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/ConsultarSituacaoLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarSituacaoLoteRps(string XML);

        /// <summary>
        /// Parameter names become element names in the request body, so renaming XML here would
        /// change what the service receives.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/ConsultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarNfsePorRps(string XML);

        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/ConsultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarLoteRps(string XML);

        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/ConsultarNfseFaixa", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarNfseFaixa(string XML);

        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/SubstituirNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string SubstituirNfse(string XML);

        /// <summary>
        /// The Dir operations mirror the Rps ones with identical signatures, and only the Action
        /// string tells them apart. A wrong Action therefore reaches a different server operation
        /// instead of failing at compile time.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/RecepcionarLoteDir", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string RecepcionarLoteDir(string XML);

        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/ConsultarSituacaoLoteDir", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarSituacaoLoteDir(string XML);

        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/ConsultarLoteDir", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarLoteDir(string XML);

        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/ConsultarDirFaixa", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarDirFaixa(string XML);

        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/ConsultarDirEnvio", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarDirEnvio(string XML);

        /// <summary>
        /// Its signature matches the other Dir operations, so only this Action string routes the
        /// call to the cancel operation.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/CancelarDirEnvio", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string CancelarDirEnvio(string XML);

        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/CartaCorrecaoNfseEnvio", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string CartaCorrecaoNfseEnvio(string XML);

        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/ConsultarNfseRecebida", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarNfseRecebida(string XML);

        /// <summary>
        /// The method name does not select the server operation, because each Action is set
        /// explicitly. A new operation added here needs its own Action string in the service's
        /// namespace.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://service.nfse.integracao.ws.publica/GerarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string GerarNfse(string XML);

    }
}
