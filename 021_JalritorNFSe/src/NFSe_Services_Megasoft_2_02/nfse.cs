namespace Jalritor.NFS_e.NFSe_Services_Megasoft_2_02 {
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://ws.megasoftarrecadanet.com.br", ConfigurationName="NFSe_Services_Megasoft_2_02.nfse")]
    public interface nfse {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://ws.megasoftarrecadanet.com.br/ConsultarNfsePorRps", ReplyAction="*")]
        ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://ws.megasoftarrecadanet.com.br/ConsultarNfsePorRps", ReplyAction="*")]
        System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse> ConsultarNfsePorRpsAsync(ConsultarNfsePorRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://ws.megasoftarrecadanet.com.br/GerarNfse", ReplyAction="*")]
        GerarNfseResponse GerarNfse(GerarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://ws.megasoftarrecadanet.com.br/GerarNfse", ReplyAction="*")]
        System.Threading.Tasks.Task<GerarNfseResponse> GerarNfseAsync(GerarNfseRequest request);
    }
}
