using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Threading.Tasks;
using Jalritor.NFS_e.NFSe_Services_Pronim_2_03;

namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_03
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [ServiceContract(ConfigurationName = "NFSe_Services_Pronim_2_03.INFSEConsultas")]
    public interface INFSEConsultas
    {
        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarSituacaoLoteRps", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarSituacaoLoteRpsResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        ConsultarSituacaoLoteRpsResponse ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRps request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarSituacaoLoteRps", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarSituacaoLoteRpsResponse")]
        Task<ConsultarSituacaoLoteRpsResponse> ConsultarSituacaoLoteRpsAsync(ConsultarSituacaoLoteRps request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarNfsePorRps", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarNfsePorRpsResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRps request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarNfsePorRps", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarNfsePorRpsResponse")]
        Task<ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(ConsultarNfsePorRps request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarLoteRps", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarLoteRpsResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        ConsultarLoteRpsResponse ConsultarLoteRps(ConsultarLoteRps request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarLoteRps", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarLoteRpsResponse")]
        Task<ConsultarLoteRpsResponse> ConsultarLoteRpsAsync(ConsultarLoteRps request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarNfse", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarNfseResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfseResponse ConsultarNfse(ConsultarNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarNfse", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarNfseResponse")]
        Task<ConsultarNfseResponse> ConsultarNfseAsync(ConsultarNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarNfseServicoPrestado", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarNfseServicoPrestadoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfseServicoPrestadoResponse ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestado request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarNfseServicoPrestado", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarNfseServicoPrestadoResponse")]
        Task<ConsultarNfseServicoPrestadoResponse> ConsultarNfseServicoPrestadoAsync(ConsultarNfseServicoPrestado request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarNfseServicoTomado", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarNfseServicoTomadoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfseServicoTomadoResponse ConsultarNfseServicoTomado(ConsultarNfseServicoTomado request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarNfseServicoTomado", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarNfseServicoTomadoResponse")]
        Task<ConsultarNfseServicoTomadoResponse> ConsultarNfseServicoTomadoAsync(ConsultarNfseServicoTomado request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarNfsePorFaixa", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarNfsePorFaixaResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfsePorFaixaResponse ConsultarNfsePorFaixa(ConsultarNfsePorFaixa request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarNfsePorFaixa", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarNfsePorFaixaResponse")]
        Task<ConsultarNfsePorFaixaResponse> ConsultarNfsePorFaixaAsync(ConsultarNfsePorFaixa request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarCartaCorrecao", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarCartaCorrecaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        ConsultarCartaCorrecaoResponse ConsultarCartaCorrecao(ConsultarCartaCorrecao request);

        [OperationContract(Action = "http://tempuri.org/INFSEConsultas/ConsultarCartaCorrecao", ReplyAction = "http://tempuri.org/INFSEConsultas/ConsultarCartaCorrecaoResponse")]
        Task<ConsultarCartaCorrecaoResponse> ConsultarCartaCorrecaoAsync(ConsultarCartaCorrecao request);
    }
}

namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_03
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [ServiceContract(ConfigurationName = "NFSe_Services_Pronim_2_03.INFSEGeracao")]
    public interface INFSEGeracao
    {
        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/RecepcionarLoteRps", ReplyAction = "http://tempuri.org/INFSEGeracao/RecepcionarLoteRpsResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        RecepcionarLoteRpsResponse RecepcionarLoteRps(RecepcionarLoteRps request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/RecepcionarLoteRps", ReplyAction = "http://tempuri.org/INFSEGeracao/RecepcionarLoteRpsResponse")]
        Task<RecepcionarLoteRpsResponse> RecepcionarLoteRpsAsync(RecepcionarLoteRps request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EnviarLoteRpsSincrono", ReplyAction = "http://tempuri.org/INFSEGeracao/EnviarLoteRpsSincronoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        EnviarLoteRpsSincronoResponse EnviarLoteRpsSincrono(EnviarLoteRpsSincrono request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EnviarLoteRpsSincrono", ReplyAction = "http://tempuri.org/INFSEGeracao/EnviarLoteRpsSincronoResponse")]
        Task<EnviarLoteRpsSincronoResponse> EnviarLoteRpsSincronoAsync(EnviarLoteRpsSincrono request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/GerarNfse", ReplyAction = "http://tempuri.org/INFSEGeracao/GerarNfseResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        GerarNfseResponse GerarNfse(GerarNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/GerarNfse", ReplyAction = "http://tempuri.org/INFSEGeracao/GerarNfseResponse")]
        Task<GerarNfseResponse> GerarNfseAsync(GerarNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/CancelarNfse", ReplyAction = "http://tempuri.org/INFSEGeracao/CancelarNfseResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        CancelarNfseResponse CancelarNfse(CancelarNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/CancelarNfse", ReplyAction = "http://tempuri.org/INFSEGeracao/CancelarNfseResponse")]
        Task<CancelarNfseResponse> CancelarNfseAsync(CancelarNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/SubstituirNfse", ReplyAction = "http://tempuri.org/INFSEGeracao/SubstituirNfseResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        SubstituirNfseResponse SubstituirNfse(SubstituirNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/SubstituirNfse", ReplyAction = "http://tempuri.org/INFSEGeracao/SubstituirNfseResponse")]
        Task<SubstituirNfseResponse> SubstituirNfseAsync(SubstituirNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/GerarCartaCorrecao", ReplyAction = "http://tempuri.org/INFSEGeracao/GerarCartaCorrecaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        GerarCartaCorrecaoResponse GerarCartaCorrecao(GerarCartaCorrecao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/GerarCartaCorrecao", ReplyAction = "http://tempuri.org/INFSEGeracao/GerarCartaCorrecaoResponse")]
        Task<GerarCartaCorrecaoResponse> GerarCartaCorrecaoAsync(GerarCartaCorrecao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/CancelarCartaCorrecao", ReplyAction = "http://tempuri.org/INFSEGeracao/CancelarCartaCorrecaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        CancelarCartaCorrecaoResponse CancelarCartaCorrecao(CancelarCartaCorrecao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/CancelarCartaCorrecao", ReplyAction = "http://tempuri.org/INFSEGeracao/CancelarCartaCorrecaoResponse")]
        Task<CancelarCartaCorrecaoResponse> CancelarCartaCorrecaoAsync(CancelarCartaCorrecao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/GerarManifestacao", ReplyAction = "http://tempuri.org/INFSEGeracao/GerarManifestacaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        GerarManifestacaoResponse GerarManifestacao(GerarManifestacao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/GerarManifestacao", ReplyAction = "http://tempuri.org/INFSEGeracao/GerarManifestacaoResponse")]
        Task<GerarManifestacaoResponse> GerarManifestacaoAsync(GerarManifestacao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EnviarLoteDeclaracao", ReplyAction = "http://tempuri.org/INFSEGeracao/EnviarLoteDeclaracaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        EnviarLoteDeclaracaoResponse EnviarLoteDeclaracao(EnviarLoteDeclaracao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EnviarLoteDeclaracao", ReplyAction = "http://tempuri.org/INFSEGeracao/EnviarLoteDeclaracaoResponse")]
        Task<EnviarLoteDeclaracaoResponse> EnviarLoteDeclaracaoAsync(EnviarLoteDeclaracao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EntregarDeclaracao", ReplyAction = "http://tempuri.org/INFSEGeracao/EntregarDeclaracaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        EntregarDeclaracaoResponse EntregarDeclaracao(EntregarDeclaracao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EntregarDeclaracao", ReplyAction = "http://tempuri.org/INFSEGeracao/EntregarDeclaracaoResponse")]
        Task<EntregarDeclaracaoResponse> EntregarDeclaracaoAsync(EntregarDeclaracao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EnviarLoteDeclaracaoNota", ReplyAction = "http://tempuri.org/INFSEGeracao/EnviarLoteDeclaracaoNotaResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        EnviarLoteDeclaracaoNotaResponse EnviarLoteDeclaracaoNota(EnviarLoteDeclaracaoNota request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EnviarLoteDeclaracaoNota", ReplyAction = "http://tempuri.org/INFSEGeracao/EnviarLoteDeclaracaoNotaResponse")]
        Task<EnviarLoteDeclaracaoNotaResponse> EnviarLoteDeclaracaoNotaAsync(EnviarLoteDeclaracaoNota request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EntregarDeclaracaoNota", ReplyAction = "http://tempuri.org/INFSEGeracao/EntregarDeclaracaoNotaResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        EntregarDeclaracaoResponse EntregarDeclaracaoNota(EntregarDeclaracao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EntregarDeclaracaoNota", ReplyAction = "http://tempuri.org/INFSEGeracao/EntregarDeclaracaoNotaResponse")]
        Task<EntregarDeclaracaoResponse> EntregarDeclaracaoNotaAsync(EntregarDeclaracao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/ConsultarDeclaracaoNota", ReplyAction = "http://tempuri.org/INFSEGeracao/ConsultarDeclaracaoNotaResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        ConsultarLoteDeclaracaoNotaResponse ConsultarDeclaracaoNota(ConsultarLoteDeclaracaoNota request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/ConsultarDeclaracaoNota", ReplyAction = "http://tempuri.org/INFSEGeracao/ConsultarDeclaracaoNotaResponse")]
        Task<ConsultarLoteDeclaracaoNotaResponse> ConsultarDeclaracaoNotaAsync(ConsultarLoteDeclaracaoNota request);
    }
}

namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_03
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [ServiceContract(ConfigurationName = "NFSe_Services_Pronim_2_03.INFSeIntegracaoDEISS")]
    public interface INFSeIntegracaoDEISS
    {
        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNFSeDEISS", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNFSeDEISSResponse")]
        string ConsultarNFSeDEISS(string xml);

        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNFSeDEISS", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNFSeDEISSResponse")]
        Task<string> ConsultarNFSeDEISSAsync(string xml);

        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ObterNotasDEISS", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ObterNotasDEISSResponse")]
        string ObterNotasDEISS(string xml);

        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ObterNotasDEISS", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ObterNotasDEISSResponse")]
        Task<string> ObterNotasDEISSAsync(string xml);

        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNotasFaltantesNFSeDEISS", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNotasFaltantesNFSeDEISSResponse")]
        string ConsultarNotasFaltantesNFSeDEISS(string xml);

        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNotasFaltantesNFSeDEISS", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNotasFaltantesNFSeDEISSResponse")]
        Task<string> ConsultarNotasFaltantesNFSeDEISSAsync(string xml);

        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarTodasNotasPorPeriodo", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarTodasNotasPorPeriodoResponse")]
        string ConsultarTodasNotasPorPeriodo(string xml);

        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarTodasNotasPorPeriodo", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarTodasNotasPorPeriodoResponse")]
        Task<string> ConsultarTodasNotasPorPeriodoAsync(string xml);
    }
}
