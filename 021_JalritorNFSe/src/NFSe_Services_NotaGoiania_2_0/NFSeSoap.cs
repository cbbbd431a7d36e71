namespace Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0 {
    using System.Xml.Serialization;
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://nfse.goiania.go.gov.br/ws/", ConfigurationName="NFSe_Services_NotaGoiania_2_0.NFSeSoap")]
    public interface NFSeSoap {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.goiania.go.gov.br/ws/GerarNfse", ReplyAction="*")]
        GerarNfseResponse GerarNfse(GerarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.goiania.go.gov.br/ws/GerarNfse", ReplyAction="*")]
        System.Threading.Tasks.Task<GerarNfseResponse> GerarNfseAsync(GerarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.goiania.go.gov.br/ws/ConsultarNfseRps", ReplyAction="*")]
        ConsultarNfseRpsResponse ConsultarNfseRps(ConsultarNfseRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.goiania.go.gov.br/ws/ConsultarNfseRps", ReplyAction="*")]
        System.Threading.Tasks.Task<ConsultarNfseRpsResponse> ConsultarNfseRpsAsync(ConsultarNfseRpsRequest request);
    }
}
