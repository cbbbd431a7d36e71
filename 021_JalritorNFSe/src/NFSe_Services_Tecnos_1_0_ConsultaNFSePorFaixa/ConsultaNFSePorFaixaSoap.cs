#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa {
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName = "NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.ConsultaNFSePorFaixaSoap")]
    public interface ConsultaNFSePorFaixaSoap {

        // CODEGEN: Generating message contract since element name mConsultaNFSePorFaixa from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/mConsultaNFSePorFaixa", ReplyAction = "*")]
        NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaResponse mConsultaNFSePorFaixa(NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequest request);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/mConsultaNFSePorFaixa", ReplyAction = "*")]
        System.Threading.Tasks.Task<NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaResponse> mConsultaNFSePorFaixaAsync(NFSe_Services_Tecnos_1_0_ConsultaNFSePorFaixa.mConsultaNFSePorFaixaRequest request);
    }
}
#pragma warning restore 1591
