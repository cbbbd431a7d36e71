// Service contract of the provider's NFS-e web service, as its client calls it (svcutil style).
namespace Jalritor.NFS_e.NFSe_Services_SigCorp_2_04
{
    /// <summary>
    /// The Namespace is a URI containing a host name, but here it only names XML elements and forms
    /// the action strings. The endpoint actually called comes from the configuration found through
    /// ConfigurationName "AbrasfPort", or from code.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", ConfigurationName = "AbrasfPort")]
    public interface AbrasfPort
    {
        /// <summary>
        /// Operations here take and return message-contract objects rather than plain strings. The
        /// caller creates the request, sets its Body with the xml text, calls the method, and reads
        /// the result field from the response's Body.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/RecepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        RecepcionarLoteRpsResponse RecepcionarLoteRps(RecepcionarLoteRpsRequest request);

        /// <summary>
        /// Task form of RecepcionarLoteRps sharing its Action, so both reach one server operation.
        /// The response object becomes available when the Task completes.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/RecepcionarLoteRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<RecepcionarLoteRpsResponse> RecepcionarLoteRpsAsync(RecepcionarLoteRpsRequest request);

        /// <summary>
        /// The Sincrono variant has its own Action and its own request and response types. Although
        /// its body carries the same single xml string, it reaches a different server operation
        /// from RecepcionarLoteRps.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/RecepcionarLoteRpsSincrono", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        RecepcionarLoteRpsSincronoResponse RecepcionarLoteRpsSincrono(RecepcionarLoteRpsSincronoRequest request);

        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/RecepcionarLoteRpsSincrono", ReplyAction = "*")]
        System.Threading.Tasks.Task<RecepcionarLoteRpsSincronoResponse> RecepcionarLoteRpsSincronoAsync(RecepcionarLoteRpsSincronoRequest request);

        /// <summary>
        /// Same request/response pattern. The response type's Body holds the returned text.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/GerarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        GerarNfseResponse GerarNfse(GerarNfseRequest request);

        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/GerarNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<GerarNfseResponse> GerarNfseAsync(GerarNfseRequest request);

        /// <summary>
        /// Cancellation follows the same shape: build the request, set Body, and read the result
        /// from the response Body.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/CancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        CancelarNfseResponse CancelarNfse(CancelarNfseRequest request);

        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/CancelarNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<CancelarNfseResponse> CancelarNfseAsync(CancelarNfseRequest request);

        /// <summary>
        /// SubstituirNfseRequest and SubstituirNfseResponse are unwrapped message contracts. Their
        /// Body member itself becomes the body's top element, named after the operation.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/SubstituirNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        SubstituirNfseResponse SubstituirNfse(SubstituirNfseRequest request);

        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/SubstituirNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<SubstituirNfseResponse> SubstituirNfseAsync(SubstituirNfseRequest request);

        /// <summary>
        /// Each query below differs from the others only in Action and in the element names of its
        /// message types.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/ConsultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarLoteRpsResponse ConsultarLoteRps(ConsultarLoteRpsRequest request);

        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/ConsultarLoteRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<ConsultarLoteRpsResponse> ConsultarLoteRpsAsync(ConsultarLoteRpsRequest request);

        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/ConsultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request);

        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/ConsultarNfsePorRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(ConsultarNfsePorRpsRequest request);

        /// <summary>
        /// The Prestado and Tomado queries have identical shapes. Only their Actions and body
        /// element names decide which one the service runs.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/ConsultarNfseServicoPrestado", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfseServicoPrestadoResponse ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestadoRequest request);

        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/ConsultarNfseServicoPrestado", ReplyAction = "*")]
        System.Threading.Tasks.Task<ConsultarNfseServicoPrestadoResponse> ConsultarNfseServicoPrestadoAsync(ConsultarNfseServicoPrestadoRequest request);

        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/ConsultarNfseServicoTomado", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfseServicoTomadoResponse ConsultarNfseServicoTomado(ConsultarNfseServicoTomadoRequest request);

        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/ConsultarNfseServicoTomado", ReplyAction = "*")]
        System.Threading.Tasks.Task<ConsultarNfseServicoTomadoResponse> ConsultarNfseServicoTomadoAsync(ConsultarNfseServicoTomadoRequest request);

        /// <summary>
        /// Last sync operation. Every sync method here is paired with a Task method of the same
        /// Action.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/ConsultarNfseFaixa", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfseFaixaResponse ConsultarNfseFaixa(ConsultarNfseFaixaRequest request);

        /// <summary>
        /// A new operation added here needs both halves plus its own request and response message
        /// types.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "https://testechapecoabrasf.meumunicipio.online/ws/ConsultarNfseFaixa", ReplyAction = "*")]
        System.Threading.Tasks.Task<ConsultarNfseFaixaResponse> ConsultarNfseFaixaAsync(ConsultarNfseFaixaRequest request);

    }
}
