// Service contract of the provider's NFS-e web service, as its client calls it (svcutil style).
namespace Jalritor.NFS_e.NFSe_Services_WebISS_2_02
{
    /// <summary>
    /// The contract namespace matches the WrapperNamespace of the message classes in Mensagens.
    /// ConfigurationName NfseWSServiceSoap is the contract name used when an endpoint is taken from
    /// configuration.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://nfse.abrasf.org.br", ConfigurationName = "NfseWSServiceSoap")]
    public interface NfseWSServiceSoap
    {
        /// <summary>
        /// Synchronous GerarNfse: nfseCabecMsg and nfseDadosMsg go out in the GerarNfseRequest
        /// wrapper, and the reply's outputXML is read from GerarNfseResponse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/GerarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.GerarNfseResponse GerarNfse(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.GerarNfseRequest request);

        /// <summary>
        /// The Task-returning form of GerarNfse; awaiting it yields the same GerarNfseResponse, and
        /// its Action URI ends in GerarNfseAsync.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/GerarNfseAsync", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.GerarNfseResponse> GerarNfseAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.GerarNfseRequest request);

        /// <summary>
        /// CancelarNfse sends CancelarNfseRequest and reads CancelarNfseResponse. SupportFaults has
        /// XmlSerializer read SOAP fault details too.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/CancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.CancelarNfseResponse CancelarNfse(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.CancelarNfseRequest request);

        /// <summary>
        /// Asynchronous cancel: the task completes with the CancelarNfseResponse, or faults with
        /// the exception the call raised.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/CancelarNfseAsync", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.CancelarNfseResponse> CancelarNfseAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.CancelarNfseRequest request);

        /// <summary>
        /// SubstituirNfse uses the same header-and-data request and outputXML reply as the other
        /// operations.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/SubstituirNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.SubstituirNfseResponse SubstituirNfse(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.SubstituirNfseRequest request);

        /// <summary>
        /// The Task form of SubstituirNfse, with its Action URI suffixed with Async.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/SubstituirNfseAsync", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.SubstituirNfseResponse> SubstituirNfseAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.SubstituirNfseRequest request);

        /// <summary>
        /// RecepcionarLoteRpsSincrono and RecepcionarLoteRps below take message classes with
        /// identical fields; their Action URIs and wrapper names are what tell them apart.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/RecepcionarLoteRpsSincrono", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsSincronoResponse RecepcionarLoteRpsSincrono(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsSincronoRequest request);

        /// <summary>
        /// The Task form of the synchronous-batch operation.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/RecepcionarLoteRpsSincronoAsync", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsSincronoResponse> RecepcionarLoteRpsSincronoAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsSincronoRequest request);

        /// <summary>
        /// RecepcionarLoteRps sends the batch in RecepcionarLoteRpsRequest and reads outputXML from
        /// RecepcionarLoteRpsResponse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/RecepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsResponse RecepcionarLoteRps(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsRequest request);

        /// <summary>
        /// The Task form of RecepcionarLoteRps.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/RecepcionarLoteRpsAsync", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsResponse> RecepcionarLoteRpsAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.RecepcionarLoteRpsRequest request);

        /// <summary>
        /// ConsultarLoteRps sends the header and query XML out and gets the answer XML back in
        /// outputXML.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsResponse ConsultarLoteRps(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsRequest request);

        /// <summary>
        /// The Task form of ConsultarLoteRps; its Action ends in ConsultarLoteRpsAsync.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarLoteRpsAsync", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsResponse> ConsultarLoteRpsAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarLoteRpsRequest request);

        /// <summary>
        /// ConsultarNfseServicoPrestado uses the ConsultarNfseServicoPrestado request and response
        /// pair from Mensagens.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfseServicoPrestado", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoResponse ConsultarNfseServicoPrestado(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoRequest request);

        /// <summary>
        /// The Task form; awaiting it gives a ConsultarNfseServicoPrestadoResponse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfseServicoPrestadoAsync", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoResponse> ConsultarNfseServicoPrestadoAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoPrestadoRequest request);

        /// <summary>
        /// ConsultarNfseServicoTomado has the same message shape, with its own wrapper names and
        /// Action URI.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfseServicoTomado", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoResponse ConsultarNfseServicoTomado(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoRequest request);

        /// <summary>
        /// The Task form of ConsultarNfseServicoTomado.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfseServicoTomadoAsync", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoResponse> ConsultarNfseServicoTomadoAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfseServicoTomadoRequest request);

        /// <summary>
        /// ConsultarNfsePorFaixa sends ConsultarNfsePorFaixaRequest and reads outputXML from
        /// ConsultarNfsePorFaixaResponse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfsePorFaixa", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaResponse ConsultarNfsePorFaixa(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaRequest request);

        /// <summary>
        /// The Task form of ConsultarNfsePorFaixa.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfsePorFaixaAsync", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaResponse> ConsultarNfsePorFaixaAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorFaixaRequest request);

        /// <summary>
        /// ConsultarNfsePorRps sends the header and RPS query XML out and gets the NFS-e answer XML
        /// back as text in outputXML.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsResponse ConsultarNfsePorRps(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsRequest request);

        /// <summary>
        /// The Task form of ConsultarNfsePorRps. Every Task-returning method here keeps the same
        /// request and response classes as its synchronous twin.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfsePorRpsAsync", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        global::System.Threading.Tasks.Task<global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(global::Jalritor.NFS_e.NFSe_Services_WebISS_2_02.ConsultarNfsePorRpsRequest request);

    }
}
