// Service contract of the provider's NFS-e web service, as its client calls it (svcutil style).
namespace Jalritor.NFS_e.NFSe_Services_Abaco_1_0_ConsultarSituacaoLoteRPS
{
    [System.ServiceModel.ServiceContract(Namespace = "http://www.e-nfs.com.br", ConfigurationName = "ConsultarSituacaoLoteRpsSoapPort")]
    public interface ConsultarSituacaoLoteRpsSoapPort
    {
        [System.ServiceModel.OperationContract(Action = "http://www.e-nfs.com.br/Execute", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ExecuteResponse Execute(ExecuteRequest request);

        [System.ServiceModel.OperationContract(Action = "http://www.e-nfs.com.br/Execute", ReplyAction = "*")]
        System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(ExecuteRequest request);

    }
}
