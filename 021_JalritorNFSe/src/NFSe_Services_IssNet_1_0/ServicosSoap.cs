#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_IssNet_1_0 {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://www.issnetonline.com.br/webservice/nfd", ConfigurationName="NFSe_Services_IssNet_1_0.ServicosSoap")]
    public interface ServicosSoap {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.issnetonline.com.br/webservice/nfd/RecepcionarLoteRps", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssNet_1_0.RecepcionarLoteRpsResponse RecepcionarLoteRps(Jalritor.NFS_e.NFSe_Services_IssNet_1_0.RecepcionarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.issnetonline.com.br/webservice/nfd/ConsultaSituacaoLoteRPS", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultaSituacaoLoteRPSResponse ConsultaSituacaoLoteRPS(Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultaSituacaoLoteRPSRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.issnetonline.com.br/webservice/nfd/ConsultarSituacaoLoteRPS", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarSituacaoLoteRPSResponse ConsultarSituacaoLoteRPS(Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarSituacaoLoteRPSRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.issnetonline.com.br/webservice/nfd/ConsultaNFSePorRPS", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultaNFSePorRPSResponse ConsultaNFSePorRPS(Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultaNFSePorRPSRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.issnetonline.com.br/webservice/nfd/ConsultarNFSePorRPS", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarNFSePorRPSResponse ConsultarNFSePorRPS(Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarNFSePorRPSRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.issnetonline.com.br/webservice/nfd/ConsultarLoteRps", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarLoteRpsResponse ConsultarLoteRps(Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.issnetonline.com.br/webservice/nfd/ConsultarNfse", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarNfseResponse ConsultarNfse(Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.issnetonline.com.br/webservice/nfd/ConsultarUrlVisualizacaoNfse", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarUrlVisualizacaoNfseResponse ConsultarUrlVisualizacaoNfse(Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarUrlVisualizacaoNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.issnetonline.com.br/webservice/nfd/ConsultarUrlVisualizacaoNfseSerie", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarUrlVisualizacaoNfseSerieResponse ConsultarUrlVisualizacaoNfseSerie(Jalritor.NFS_e.NFSe_Services_IssNet_1_0.ConsultarUrlVisualizacaoNfseSerieRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.issnetonline.com.br/webservice/nfd/CancelarNfse", ReplyAction="*")]
        Jalritor.NFS_e.NFSe_Services_IssNet_1_0.CancelarNfseResponse CancelarNfse(Jalritor.NFS_e.NFSe_Services_IssNet_1_0.CancelarNfseRequest request);
    }
    
}

#pragma warning restore 1591
