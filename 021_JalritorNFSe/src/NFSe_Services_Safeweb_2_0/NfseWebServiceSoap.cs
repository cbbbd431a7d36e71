// Service contract of the provider's NFS-e web service, as its client calls it (svcutil style).
namespace Jalritor.NFS_e.NFSe_Services_Safeweb_2_0
{
    /// <summary>
    /// tempuri.org is the default namespace of .NET web services. Each Action below is built from
    /// it plus the operation name, and ConfigurationName "NfseWebServiceSoap" links the contract to
    /// its endpoint configuration.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://tempuri.org/", ConfigurationName = "NfseWebServiceSoap")]
    public interface NfseWebServiceSoap
    {
        /// <summary>
        /// This is the only operation with no result. It is still request-reply, since IsOneWay is
        /// not set, so the client waits for the reply but exposes nothing from it. The two strings
        /// travel as elements of the body wrapper, cabecalho first and then the batch XML, each as
        /// escaped text.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/RecepcionarLoteRps100", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        void RecepcionarLoteRps100(string cabecalho, string enviarLoteRpsEnvio);

        /// <summary>
        /// Task-based twin of the method above, with the same Action, so both reach one server
        /// operation. The Task completes when the reply arrives and carries no value, matching the
        /// void sync form.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/RecepcionarLoteRps100", ReplyAction = "*")]
        System.Threading.Tasks.Task RecepcionarLoteRps100Async(string cabecalho, string enviarLoteRpsEnvio);

        /// <summary>
        /// Differs from RecepcionarLoteRps100 only in Action and return type. The Action picks the
        /// server method, and the string return means the reply text is read and handed back.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/RecepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string RecepcionarLoteRps(string cabecalho, string enviarLoteRpsEnvio);

        /// <summary>
        /// Every sync operation in this interface has exactly one Task-returning counterpart with
        /// an identical Action and parameter list. Changing one half without the other leaves them
        /// out of step.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/RecepcionarLoteRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> RecepcionarLoteRpsAsync(string cabecalho, string enviarLoteRpsEnvio);

        /// <summary>
        /// The second parameter's name is written as its element name, so consultarLoteRpsEnvio
        /// must keep the spelling the service expects.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarLoteRps(string cabecalho, string consultarLoteRpsEnvio);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultarLoteRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultarLoteRpsAsync(string cabecalho, string consultarLoteRpsEnvio);

        /// <summary>
        /// Same two-string request as the other queries: cabecalho, then the query document as
        /// text.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarNfsePorRps(string cabecalho, string consultarNfseRpsEnvio);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultarNfsePorRps", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultarNfsePorRpsAsync(string cabecalho, string consultarNfseRpsEnvio);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultarNfseFaixa", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultarNfseFaixa(string cabecalho, string consultarNfseFaixaEnvio);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultarNfseFaixa", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultarNfseFaixaAsync(string cabecalho, string consultarNfseFaixaEnvio);

        /// <summary>
        /// The reply string is returned unparsed, and the caller interprets it.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/CancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string CancelarNfse(string cabecalho, string cancelarNfseEnvio);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/CancelarNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> CancelarNfseAsync(string cabecalho, string cancelarNfseEnvio);

        /// <summary>
        /// Follows the same cabecalho-plus-document pattern. Its Action alone distinguishes it from
        /// CancelarNfse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/SubstituirNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string SubstituirNfse(string cabecalho, string substituirNfseEnvio);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/SubstituirNfse", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> SubstituirNfseAsync(string cabecalho, string substituirNfseEnvio);

        /// <summary>
        /// AssinaDados is the only operation here without a cabecalho argument. Only the XML string
        /// is sent.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/AssinaDados", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string AssinaDados(string XML);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/AssinaDados", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> AssinaDadosAsync(string XML);

        /// <summary>
        /// periodo is passed through as a plain string with no client-side parsing or checking, so
        /// its format is whatever the service accepts.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaLoteRpsResposta", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultaListaLoteRpsResposta(string cabecalho, string periodo);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaLoteRpsResposta", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultaListaLoteRpsRespostaAsync(string cabecalho, string periodo);

        /// <summary>
        /// From here to the end, each operation takes only the cabecalho string, so these requests
        /// carry no document beyond it.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaConfiguracaoPrefeitura", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultaConfiguracaoPrefeitura(string cabecalho);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaConfiguracaoPrefeitura", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultaConfiguracaoPrefeituraAsync(string cabecalho);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaPrestador", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultaPrestador(string cabecalho);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaPrestador", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultaPrestadorAsync(string cabecalho);

        /// <summary>
        /// Same single-argument shape as ConsultaConfiguracaoPrefeitura. Only the Action and the
        /// wrapper element name differ.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaItemServicoPrefeitura", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultaListaItemServicoPrefeitura(string cabecalho);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaItemServicoPrefeitura", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultaListaItemServicoPrefeituraAsync(string cabecalho);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaExigibilidadePrefeitura", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultaListaExigibilidadePrefeitura(string cabecalho);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaExigibilidadePrefeitura", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultaListaExigibilidadePrefeituraAsync(string cabecalho);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaCnaePrefeitura", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultaListaCnaePrefeitura(string cabecalho);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaCnaePrefeitura", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultaListaCnaePrefeituraAsync(string cabecalho);

        /// <summary>
        /// The reply comes back as one string for the caller to parse.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaRegimeEspecialPrefeitura", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultaListaRegimeEspecialPrefeitura(string cabecalho);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaRegimeEspecialPrefeitura", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultaListaRegimeEspecialPrefeituraAsync(string cabecalho);

        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaMensagemRetorno", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        string ConsultaListaMensagemRetorno(string cabecalho);

        /// <summary>
        /// This last async twin keeps the pairing rule: a new operation needs a sync method and a
        /// Task method sharing one Action.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://tempuri.org/ConsultaListaMensagemRetorno", ReplyAction = "*")]
        System.Threading.Tasks.Task<string> ConsultaListaMensagemRetornoAsync(string cabecalho);

    }
}
