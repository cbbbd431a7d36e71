#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS {
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName = "NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.ConsultaNFSePorRPSSoap")]
    public interface ConsultaNFSePorRPSSoap {

        // CODEGEN: Generating message contract since element name mConsultaNFSePorRPS from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/mConsultaNFSePorRPS", ReplyAction = "*")]
        NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSResponse mConsultaNFSePorRPS(NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequest request);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/mConsultaNFSePorRPS", ReplyAction = "*")]
        System.Threading.Tasks.Task<NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSResponse> mConsultaNFSePorRPSAsync(NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.mConsultaNFSePorRPSRequest request);
    }
}
#pragma warning restore 1591
