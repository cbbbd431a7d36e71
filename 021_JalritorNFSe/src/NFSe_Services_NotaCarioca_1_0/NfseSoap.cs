namespace Jalritor.NFS_e.NFSe_Services_NotaCarioca_1_0 {
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://notacarioca.rio.gov.br/", ConfigurationName="NFSe_Services_NotaCarioca_1_0.NfseSoap")]
    public interface NfseSoap {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://notacarioca.rio.gov.br/ConsultarNfse", ReplyAction="*")]
        ConsultarNfseResponse ConsultarNfse(ConsultarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://notacarioca.rio.gov.br/ConsultarNfsePorRps", ReplyAction="*")]
        ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://notacarioca.rio.gov.br/ConsultarLoteRps", ReplyAction="*")]
        ConsultarLoteRpsResponse ConsultarLoteRps(ConsultarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://notacarioca.rio.gov.br/ConsultarSituacaoLoteRps", ReplyAction="*")]
        ConsultarSituacaoLoteRpsResponse ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://notacarioca.rio.gov.br/RecepcionarLoteRps", ReplyAction="*")]
        RecepcionarLoteRpsResponse RecepcionarLoteRps(RecepcionarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://notacarioca.rio.gov.br/CancelarNfse", ReplyAction="*")]
        CancelarNfseResponse CancelarNfse(CancelarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://notacarioca.rio.gov.br/GerarNfse", ReplyAction="*")]
        GerarNfseResponse GerarNfse(GerarNfseRequest request);
    }
}
