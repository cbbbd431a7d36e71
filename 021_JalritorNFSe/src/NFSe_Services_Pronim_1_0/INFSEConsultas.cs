namespace Jalritor.NFS_e.NFSe_Services_Pronim_1_0 {
    using System.Xml.Serialization;
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="NFSe_Services_Pronim_1_0.INFSEConsultas")]
    public interface INFSEConsultas {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEConsultas/ConsultarSituacaoLoteRps", ReplyAction="http://tempuri.org/INFSEConsultas/ConsultarSituacaoLoteRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        ConsultarSituacaoLoteRpsResponse ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRps request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEConsultas/ConsultarNfsePorRps", ReplyAction="http://tempuri.org/INFSEConsultas/ConsultarNfsePorRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRps request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEConsultas/ConsultarLoteRps", ReplyAction="http://tempuri.org/INFSEConsultas/ConsultarLoteRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        ConsultarLoteRpsResponse ConsultarLoteRps(ConsultarLoteRps request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEConsultas/ConsultarNfse", ReplyAction="http://tempuri.org/INFSEConsultas/ConsultarNfseResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        ConsultarNfseResponse ConsultarNfse(ConsultarNfse request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEConsultas/ConsultarNfseServicoPrestado", ReplyAction="http://tempuri.org/INFSEConsultas/ConsultarNfseServicoPrestadoResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        ConsultarNfseServicoPrestadoResponse ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestado request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEConsultas/ConsultarNfseServicoTomado", ReplyAction="http://tempuri.org/INFSEConsultas/ConsultarNfseServicoTomadoResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        ConsultarNfseServicoTomadoResponse ConsultarNfseServicoTomado(ConsultarNfseServicoTomado request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEConsultas/ConsultarNfsePorFaixa", ReplyAction="http://tempuri.org/INFSEConsultas/ConsultarNfsePorFaixaResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        ConsultarNfsePorFaixaResponse ConsultarNfsePorFaixa(ConsultarNfsePorFaixa request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSEConsultas/ConsultarCartaCorrecao", ReplyAction="http://tempuri.org/INFSEConsultas/ConsultarCartaCorrecaoResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        ConsultarCartaCorrecaoResponse ConsultarCartaCorrecao(ConsultarCartaCorrecao request);
    }
}
