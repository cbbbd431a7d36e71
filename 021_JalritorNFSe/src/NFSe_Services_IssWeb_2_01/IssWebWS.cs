// Service contract of the provider's NFS-e web service, as its client calls it (svcutil style).
namespace Jalritor.NFS_e.NFSe_Services_IssWeb_2_01
{
    /// <summary>
    /// ConfigurationName IssWebWS is the contract name a configured endpoint must carry. The
    /// contract namespace is the service's own and differs from the schema namespace that the
    /// message classes use for the envelope types.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://ws.issweb.fiorilli.com.br/", ConfigurationName = "IssWebWS")]
    public interface IssWebWS
    {
        /// <summary>
        /// The method takes and returns message contract classes, so the SOAP body is exactly the
        /// wrapper, envelope and credentials that those classes define. SupportFaults lets the
        /// XmlSerializer read fault details as well.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/consultarNfseServicoTomado", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        consultarNfseServicoTomadoResponse consultarNfseServicoTomado(consultarNfseServicoTomado request);

        /// <summary>
        /// WCF pairs a method with its Task-returning Async twin of the same name into one
        /// operation, so this method sends the same Action and message. Its Task completes with the
        /// response or fails with the exceptions the blocking call would throw.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/consultarNfseServicoTomado", ReplyAction = "*")]
        System.Threading.Tasks.Task<consultarNfseServicoTomadoResponse> consultarNfseServicoTomadoAsync(consultarNfseServicoTomado request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/consultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        consultarNfsePorRpsResponse consultarNfsePorRps(consultarNfsePorRps request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/consultarNfsePorRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<consultarNfsePorRpsResponse> consultarNfsePorRpsAsync(consultarNfsePorRps request);

        /// <summary>
        /// recepcionarLoteRpsSincrono further down has its own Action and its own request type.
        /// Switching between the two calls therefore means changing both the method and the message
        /// class.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/recepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        recepcionarLoteRpsResponse recepcionarLoteRps(recepcionarLoteRps request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/recepcionarLoteRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<recepcionarLoteRpsResponse> recepcionarLoteRpsAsync(recepcionarLoteRps request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/consultarNfseServicoPrestado", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        consultarNfseServicoPrestadoResponse consultarNfseServicoPrestado(consultarNfseServicoPrestado request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/consultarNfseServicoPrestado", ReplyAction = "*")]
        System.Threading.Tasks.Task<consultarNfseServicoPrestadoResponse> consultarNfseServicoPrestadoAsync(consultarNfseServicoPrestado request);

        /// <summary>
        /// As with every operation here, ReplyAction "*" means the reply's Action header is not
        /// matched against a fixed value.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/gerarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        gerarNfseResponse gerarNfse(gerarNfse request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/gerarNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<gerarNfseResponse> gerarNfseAsync(gerarNfse request);

        /// <summary>
        /// Each request type carries the operation's name, and its response type is that name plus
        /// Response. That naming is how an operation's wire format is found in the message classes.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/cancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        cancelarNfseResponse cancelarNfse(cancelarNfse request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/cancelarNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<cancelarNfseResponse> cancelarNfseAsync(cancelarNfse request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/substituirNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        substituirNfseResponse substituirNfse(substituirNfse request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/substituirNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<substituirNfseResponse> substituirNfseAsync(substituirNfse request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/consultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        consultarLoteRpsResponse consultarLoteRps(consultarLoteRps request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/consultarLoteRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<consultarLoteRpsResponse> consultarLoteRpsAsync(consultarLoteRps request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/recepcionarLoteRpsSincrono", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        recepcionarLoteRpsSincronoResponse recepcionarLoteRpsSincrono(recepcionarLoteRpsSincrono request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/recepcionarLoteRpsSincrono", ReplyAction = "*")]
        System.Threading.Tasks.Task<recepcionarLoteRpsSincronoResponse> recepcionarLoteRpsSincronoAsync(recepcionarLoteRpsSincrono request);

        /// <summary>
        /// This is the last of ten operations. Adding another takes a new Action, a request and a
        /// response message class with matching wrapper names, and both a blocking and an Async
        /// method.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/consultarNfsePorFaixa", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        consultarNfsePorFaixaResponse consultarNfsePorFaixa(consultarNfsePorFaixa request);

        [System.ServiceModel.OperationContract(Action = "http://ws.issweb.fiorilli.com.br/consultarNfsePorFaixa", ReplyAction = "*")]
        System.Threading.Tasks.Task<consultarNfsePorFaixaResponse> consultarNfsePorFaixaAsync(consultarNfsePorFaixa request);

    }
}
