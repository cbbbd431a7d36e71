#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono {
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName = "NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.EnvioLoteRPSSincronoSoap")]
    public interface EnvioLoteRPSSincronoSoap {

        // CODEGEN: Generating message contract since element name mEnvioLoteRPSSincrono from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/mEnvioLoteRPSSincrono", ReplyAction = "*")]
        NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoResponse mEnvioLoteRPSSincrono(NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequest request);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/mEnvioLoteRPSSincrono", ReplyAction = "*")]
        System.Threading.Tasks.Task<NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoResponse> mEnvioLoteRPSSincronoAsync(NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.mEnvioLoteRPSSincronoRequest request);
    }
}
#pragma warning restore 1591
