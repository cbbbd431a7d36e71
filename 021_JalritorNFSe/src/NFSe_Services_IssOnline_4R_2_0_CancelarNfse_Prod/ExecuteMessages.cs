// Message contracts of the provider's service (svcutil style), as its client fills and reads them.
namespace Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Prod
{
    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ExecuteRequest
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "Abrasf2", Order = 0)]
        public string Entrada;

        public ExecuteRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ExecuteResponse
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "Abrasf2", Order = 0)]
        public string Resposta;

        public ExecuteResponse()
        {
        }
    }

}
