namespace Jalritor.NFS_e.NFSe_Services_Isse_2_01 {
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="https://isseteste.maringa.pr.gov.br/ws/", ConfigurationName="NFSe_Services_Isse_2_01.NfseServicesPort")]
    public interface NfseServicesPort {
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#EnviarLoteRps", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string EnviarLoteRps(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#EnviarLoteDeducaoSincrono", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string EnviarLoteDeducaoSincrono(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#EnviarLoteRpsSincrono", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string EnviarLoteRpsSincrono(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#GerarNfse", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string GerarNfse(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#CancelarNfse", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string CancelarNfse(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#SubstituirNfse", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string SubstituirNfse(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#ConsultarLoteRps", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string ConsultarLoteRps(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#ConsultarNfseRps", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string ConsultarNfseRps(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#ConsultarNfseServicoPrestado", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string ConsultarNfseServicoPrestado(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#ConsultarNfseServicoTomado", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string ConsultarNfseServicoTomado(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#ConsultarNfseFaixa", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        string ConsultarNfseFaixa(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#ValidarXml", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        object ValidarXml(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="https://isseteste.maringa.pr.gov.br/ws/#Teste", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style=System.ServiceModel.OperationFormatStyle.Rpc, Use=System.ServiceModel.OperationFormatUse.Encoded, SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        object Teste(string xml);
    }
}
