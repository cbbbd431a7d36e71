#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Prod {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="Abrasf2", ConfigurationName="NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Prod.CancelarNfseSoapPort")]
    public interface CancelarNfseSoapPort {
        
        [System.ServiceModel.OperationContractAttribute(Action="Abrasf2action/ACANCELARNFSE.Execute", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Prod.ExecuteResponse Execute(Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Prod.ExecuteRequest request);
        
        // CODEGEN: Generating message contract since the operation Execute is neither RPC nor document wrapped.
        [System.ServiceModel.OperationContractAttribute(Action="Abrasf2action/ACANCELARNFSE.Execute", ReplyAction="*")]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Prod.ExecuteResponse> ExecuteAsync(Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Prod.ExecuteRequest request);
    }
}

#pragma warning restore 1591
