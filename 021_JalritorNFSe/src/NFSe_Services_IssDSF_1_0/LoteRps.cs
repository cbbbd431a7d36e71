// Service contract of the provider's NFS-e web service, as its client calls it (svcutil style).
namespace Jalritor.NFS_e.NFSe_Services_IssDSF_1_0
{
    /// <summary>
    /// ConfigurationName is the contract name a configured endpoint refers to. Every operation
    /// below has an Action in this namespace.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://proces.wsnfe2.dsfnet.com.br", ConfigurationName = "LoteRps")]
    public interface LoteRps
    {
        /// <summary>
        /// Rpc style wraps the message parts in an element named after the operation. SupportFaults
        /// has fault details read with XmlSerializer too.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/consultarSequencialRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(Style = System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults = true)]
        consultarSequencialRpsResponse consultarSequencialRps(consultarSequencialRpsRequest request);

        /// <summary>
        /// The Task overload shares the synchronous method's Action, so WCF pairs the two as one
        /// operation.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/consultarSequencialRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<consultarSequencialRpsResponse> consultarSequencialRpsAsync(consultarSequencialRpsRequest request);

        /// <summary>
        /// The request and response are typed message classes, enviarSincronoRequest and
        /// enviarSincronoResponse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/enviarSincrono", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(Style = System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults = true)]
        enviarSincronoResponse enviarSincrono(enviarSincronoRequest request);

        /// <summary>
        /// Task form of enviarSincrono, under the same Action.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/enviarSincrono", ReplyAction = "*")]
        System.Threading.Tasks.Task<enviarSincronoResponse> enviarSincronoAsync(enviarSincronoRequest request);

        /// <summary>
        /// Same Rpc-style wrapping as the other operations. Only the action and the message types
        /// differ.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/enviar", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(Style = System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults = true)]
        enviarResponse enviar(enviarRequest request);

        /// <summary>
        /// Task form of enviar, under the same Action.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/enviar", ReplyAction = "*")]
        System.Threading.Tasks.Task<enviarResponse> enviarAsync(enviarRequest request);

        /// <summary>
        /// Sends a consultarLoteRequest and returns a consultarLoteResponse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/consultarLote", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(Style = System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults = true)]
        consultarLoteResponse consultarLote(consultarLoteRequest request);

        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/consultarLote", ReplyAction = "*")]
        System.Threading.Tasks.Task<consultarLoteResponse> consultarLoteAsync(consultarLoteRequest request);

        /// <summary>
        /// Sends a consultarNotaRequest and returns a consultarNotaResponse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/consultarNota", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(Style = System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults = true)]
        consultarNotaResponse consultarNota(consultarNotaRequest request);

        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/consultarNota", ReplyAction = "*")]
        System.Threading.Tasks.Task<consultarNotaResponse> consultarNotaAsync(consultarNotaRequest request);

        /// <summary>
        /// Sends a cancelarRequest and returns a cancelarResponse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/cancelar", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(Style = System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults = true)]
        cancelarResponse cancelar(cancelarRequest request);

        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/cancelar", ReplyAction = "*")]
        System.Threading.Tasks.Task<cancelarResponse> cancelarAsync(cancelarRequest request);

        /// <summary>
        /// Sends a consultarNFSeRpsRequest and returns a consultarNFSeRpsResponse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/consultarNFSeRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(Style = System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults = true)]
        consultarNFSeRpsResponse consultarNFSeRps(consultarNFSeRpsRequest request);

        /// <summary>
        /// Task form of consultarNFSeRps. Its Action must stay equal to the synchronous one.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://proces.wsnfe2.dsfnet.com.br/consultarNFSeRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<consultarNFSeRpsResponse> consultarNFSeRpsAsync(consultarNFSeRpsRequest request);

    }
}
