#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe {
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName = "NFSe_Services_Tecnos_1_0_CancelamentoNFSe.CancelamentoNFSeSoap")]
    public interface CancelamentoNFSeSoap {

        // CODEGEN: Generating message contract since element name mCancelamentoNFSe from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/mCancelamentoNFSe", ReplyAction = "*")]
        NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeResponse mCancelamentoNFSe(NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequest request);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/mCancelamentoNFSe", ReplyAction = "*")]
        System.Threading.Tasks.Task<NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeResponse> mCancelamentoNFSeAsync(NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequest request);
    }
}
#pragma warning restore 1591
