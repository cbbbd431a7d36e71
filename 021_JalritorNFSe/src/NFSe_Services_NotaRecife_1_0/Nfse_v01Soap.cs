namespace Jalritor.NFS_e.NFSe_Services_NotaRecife_1_0 {
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://nfse.recife.pe.gov.br/", ConfigurationName="NFSe_Services_NotaRecife_1_0.Nfse_v01Soap")]
    public interface Nfse_v01Soap {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/ConsultarNfse", ReplyAction="*")]
        ConsultarNfseResponse ConsultarNfse(ConsultarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/ConsultarNfse", ReplyAction="*")]
        System.Threading.Tasks.Task<ConsultarNfseResponse> ConsultarNfseAsync(ConsultarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/ConsultarNfsePorRps", ReplyAction="*")]
        ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/ConsultarNfsePorRps", ReplyAction="*")]
        System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(ConsultarNfsePorRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/ConsultarLoteRps", ReplyAction="*")]
        ConsultarLoteRpsResponse ConsultarLoteRps(ConsultarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/ConsultarLoteRps", ReplyAction="*")]
        System.Threading.Tasks.Task<ConsultarLoteRpsResponse> ConsultarLoteRpsAsync(ConsultarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/ConsultarSituacaoLoteRps", ReplyAction="*")]
        ConsultarSituacaoLoteRpsResponse ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/ConsultarSituacaoLoteRps", ReplyAction="*")]
        System.Threading.Tasks.Task<ConsultarSituacaoLoteRpsResponse> ConsultarSituacaoLoteRpsAsync(ConsultarSituacaoLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/RecepcionarLoteRps", ReplyAction="*")]
        RecepcionarLoteRpsResponse RecepcionarLoteRps(RecepcionarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/RecepcionarLoteRps", ReplyAction="*")]
        System.Threading.Tasks.Task<RecepcionarLoteRpsResponse> RecepcionarLoteRpsAsync(RecepcionarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/CancelarNfse", ReplyAction="*")]
        CancelarNfseResponse CancelarNfse(CancelarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/CancelarNfse", ReplyAction="*")]
        System.Threading.Tasks.Task<CancelarNfseResponse> CancelarNfseAsync(CancelarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/GerarNfse", ReplyAction="*")]
        GerarNfseResponse GerarNfse(GerarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.recife.pe.gov.br/GerarNfse", ReplyAction="*")]
        System.Threading.Tasks.Task<GerarNfseResponse> GerarNfseAsync(GerarNfseRequest request);
    }
}
