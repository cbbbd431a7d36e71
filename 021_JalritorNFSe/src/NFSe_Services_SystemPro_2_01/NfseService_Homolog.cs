#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_SystemPro_2_01 {
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.Xml.Schema;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://NFSe.wsservices.systempro.com.br/", ConfigurationName="NFSe_Services_SystemPro_2_01.NfseService_Homolog")]
    public interface NfseService_Homolog {
        
        // CODEGEN: Generating message contract since element name CancelarNfse from namespace http://NFSe.wsservices.systempro.com.br/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/CancelarNfseRequest", ReplyAction="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/CancelarNfseResponse")]
        Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.CancelarNfseResponse CancelarNfse(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.CancelarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/CancelarNfseRequest", ReplyAction="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/CancelarNfseResponse")]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.CancelarNfseResponse> CancelarNfseAsync(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.CancelarNfseRequest request);
        
        // CODEGEN: Generating message contract since element name SubstituirNfse from namespace http://NFSe.wsservices.systempro.com.br/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/SubstituirNfseRequest" +
            "", ReplyAction="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/SubstituirNfseResponse")]
        Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.SubstituirNfseResponse SubstituirNfse(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.SubstituirNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/SubstituirNfseRequest" +
            "", ReplyAction="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/SubstituirNfseResponse")]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.SubstituirNfseResponse> SubstituirNfseAsync(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.SubstituirNfseRequest request);
        
        // CODEGEN: Generating message contract since element name ConsultarNfseFaixa from namespace http://NFSe.wsservices.systempro.com.br/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/ConsultarNfseFaixaReques" +
            "t", ReplyAction="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/ConsultarNfseFaixaResponse")]
        Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.ConsultarNfseFaixaResponse ConsultarNfseFaixa(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.ConsultarNfseFaixaRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/ConsultarNfseFaixaReques" +
            "t", ReplyAction="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/ConsultarNfseFaixaResponse")]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.ConsultarNfseFaixaResponse> ConsultarNfseFaixaAsync(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.ConsultarNfseFaixaRequest request);
        
        // CODEGEN: Generating message contract since element name EnviarLoteRpsSincrono from namespace http://NFSe.wsservices.systempro.com.br/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/EnviarLoteRpsSincronoR" +
            "equest", ReplyAction="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/EnviarLoteRpsSincronoResponse")]
        Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.EnviarLoteRpsSincronoResponse EnviarLoteRpsSincrono(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.EnviarLoteRpsSincronoRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/EnviarLoteRpsSincronoR" +
            "equest", ReplyAction="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/EnviarLoteRpsSincronoResponse")]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.EnviarLoteRpsSincronoResponse> EnviarLoteRpsSincronoAsync(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.EnviarLoteRpsSincronoRequest request);
        
        // CODEGEN: Generating message contract since element name GerarNfse from namespace http://NFSe.wsservices.systempro.com.br/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/GerarNfseRequest", ReplyAction="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/GerarNfseResponse")]
        Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.GerarNfseResponse GerarNfse(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.GerarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/GerarNfseRequest", ReplyAction="http://NFSe.wsservices.systempro.com.br/NfseService_Homolog/GerarNfseResponse")]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.GerarNfseResponse> GerarNfseAsync(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.GerarNfseRequest request);
    }
}
#pragma warning restore 1591
