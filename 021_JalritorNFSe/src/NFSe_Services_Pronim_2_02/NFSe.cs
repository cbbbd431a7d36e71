using System.CodeDom.Compiler;
using System.ServiceModel;
using Jalritor.NFS_e.NFSe_Services_Pronim_2_02;

namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_02
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [ServiceContract(ConfigurationName = "NFSe_Services_Pronim_2_02.INFSEGeracao")]
    public interface INFSEGeracao
    {
        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/RecepcionarLoteRps", ReplyAction = "http://tempuri.org/INFSEGeracao/RecepcionarLoteRpsResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        RecepcionarLoteRpsResponse RecepcionarLoteRps(RecepcionarLoteRps request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EnviarLoteRpsSincrono", ReplyAction = "http://tempuri.org/INFSEGeracao/EnviarLoteRpsSincronoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        EnviarLoteRpsSincronoResponse EnviarLoteRpsSincrono(EnviarLoteRpsSincrono request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/GerarNfse", ReplyAction = "http://tempuri.org/INFSEGeracao/GerarNfseResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        GerarNfseResponse GerarNfse(GerarNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/CancelarNfse", ReplyAction = "http://tempuri.org/INFSEGeracao/CancelarNfseResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        CancelarNfseResponse CancelarNfse(CancelarNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/SubstituirNfse", ReplyAction = "http://tempuri.org/INFSEGeracao/SubstituirNfseResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        SubstituirNfseResponse SubstituirNfse(SubstituirNfse request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/GerarCartaCorrecao", ReplyAction = "http://tempuri.org/INFSEGeracao/GerarCartaCorrecaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        GerarCartaCorrecaoResponse GerarCartaCorrecao(GerarCartaCorrecao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/CancelarCartaCorrecao", ReplyAction = "http://tempuri.org/INFSEGeracao/CancelarCartaCorrecaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        CancelarCartaCorrecaoResponse CancelarCartaCorrecao(CancelarCartaCorrecao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/GerarManifestacao", ReplyAction = "http://tempuri.org/INFSEGeracao/GerarManifestacaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        GerarManifestacaoResponse GerarManifestacao(GerarManifestacao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EnviarLoteDeclaracao", ReplyAction = "http://tempuri.org/INFSEGeracao/EnviarLoteDeclaracaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        EnviarLoteDeclaracaoResponse EnviarLoteDeclaracao(EnviarLoteDeclaracao request);

        [OperationContract(Action = "http://tempuri.org/INFSEGeracao/EntregarDeclaracao", ReplyAction = "http://tempuri.org/INFSEGeracao/EntregarDeclaracaoResponse")]
        [XmlSerializerFormat(SupportFaults = true)]
        EntregarDeclaracaoResponse EntregarDeclaracao(EntregarDeclaracao request);
    }
}

namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_02
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [ServiceContract(ConfigurationName = "NFSe_Services_Pronim_2_02.INFSeIntegracaoDEISS")]
    public interface INFSeIntegracaoDEISS
    {
        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNFSeDEISS", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNFSeDEISSResponse")]
        string ConsultarNFSeDEISS(string xml);

        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ObterNotasDEISS", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ObterNotasDEISSResponse")]
        string ObterNotasDEISS(string xml);

        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNotasFaltantesNFSeDEISS", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNotasFaltantesNFSeDEISSResponse")]
        string ConsultarNotasFaltantesNFSeDEISS(string xml);

        [OperationContract(Action = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarTodasNotasPorPeriodo", ReplyAction = "http://tempuri.org/INFSeIntegracaoDEISS/ConsultarTodasNotasPorPeriodoResponse")]
        string ConsultarTodasNotasPorPeriodo(string xml);
    }
}
