#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS {
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName = "NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.ConsultaLoteRPSSoap")]
    public interface ConsultaLoteRPSSoap {

        // CODEGEN: Generating message contract since element name mConsultaLoteRPS from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/mConsultaLoteRPS", ReplyAction = "*")]
        NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSResponse mConsultaLoteRPS(NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequest request);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/mConsultaLoteRPS", ReplyAction = "*")]
        System.Threading.Tasks.Task<NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSResponse> mConsultaLoteRPSAsync(NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequest request);
    }
}
#pragma warning restore 1591
