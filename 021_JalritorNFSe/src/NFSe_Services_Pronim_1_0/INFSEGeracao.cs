namespace Jalritor.NFS_e.NFSe_Services_Pronim_1_0 {
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="NFSe_Services_Pronim_1_0.INFSEGeracao")]
    public interface INFSEGeracao {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEGeracao/RecepcionarLoteRps", ReplyAction="http://tempuri.org/INFSEGeracao/RecepcionarLoteRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        RecepcionarLoteRpsResponse RecepcionarLoteRps(RecepcionarLoteRps request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEGeracao/EnviarLoteRpsSincrono", ReplyAction="http://tempuri.org/INFSEGeracao/EnviarLoteRpsSincronoResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        EnviarLoteRpsSincronoResponse EnviarLoteRpsSincrono(EnviarLoteRpsSincrono request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEGeracao/GerarNfse", ReplyAction="http://tempuri.org/INFSEGeracao/GerarNfseResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        GerarNfseResponse GerarNfse(GerarNfse request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEGeracao/CancelarNfse", ReplyAction="http://tempuri.org/INFSEGeracao/CancelarNfseResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CancelarNfseResponse CancelarNfse(CancelarNfse request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEGeracao/SubstituirNfse", ReplyAction="http://tempuri.org/INFSEGeracao/SubstituirNfseResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SubstituirNfseResponse SubstituirNfse(SubstituirNfse request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEGeracao/GerarCartaCorrecao", ReplyAction="http://tempuri.org/INFSEGeracao/GerarCartaCorrecaoResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        GerarCartaCorrecaoResponse GerarCartaCorrecao(GerarCartaCorrecao request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEGeracao/CancelarCartaCorrecao", ReplyAction="http://tempuri.org/INFSEGeracao/CancelarCartaCorrecaoResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        CancelarCartaCorrecaoResponse CancelarCartaCorrecao(CancelarCartaCorrecao request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEGeracao/GerarManifestacao", ReplyAction="http://tempuri.org/INFSEGeracao/GerarManifestacaoResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        GerarManifestacaoResponse GerarManifestacao(GerarManifestacao request);
    }
}
