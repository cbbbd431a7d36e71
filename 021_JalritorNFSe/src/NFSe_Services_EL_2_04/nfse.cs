#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_EL_2_04 {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://nfse.abrasf.org.br", ConfigurationName="NFSe_Services_EL_2_04.nfse")]
    public interface nfse {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/CancelarNfse", ReplyAction="http://nfse.abrasf.org.br/nfse/CancelarNfseResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoPrestadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(SubstituirNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(CancelarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(GerarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoTomadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsSincronoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorFaixaResponse))]
        CancelarNfseResponse1 CancelarNfse(CancelarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/CancelarNfse", ReplyAction="http://nfse.abrasf.org.br/nfse/CancelarNfseResponse")]
        System.Threading.Tasks.Task<CancelarNfseResponse1> CancelarNfseAsync(CancelarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/ConsultarLoteRps", ReplyAction="http://nfse.abrasf.org.br/nfse/ConsultarLoteRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoPrestadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(SubstituirNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(CancelarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(GerarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoTomadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsSincronoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorFaixaResponse))]
        ConsultarLoteRpsResponse1 ConsultarLoteRps(ConsultarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/ConsultarLoteRps", ReplyAction="http://nfse.abrasf.org.br/nfse/ConsultarLoteRpsResponse")]
        System.Threading.Tasks.Task<ConsultarLoteRpsResponse1> ConsultarLoteRpsAsync(ConsultarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/ConsultarNfsePorFaixa", ReplyAction="http://nfse.abrasf.org.br/nfse/ConsultarNfsePorFaixaResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoPrestadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(SubstituirNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(CancelarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(GerarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoTomadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsSincronoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorFaixaResponse))]
        ConsultarNfsePorFaixaResponse1 ConsultarNfsePorFaixa(ConsultarNfsePorFaixaRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/ConsultarNfsePorFaixa", ReplyAction="http://nfse.abrasf.org.br/nfse/ConsultarNfsePorFaixaResponse")]
        System.Threading.Tasks.Task<ConsultarNfsePorFaixaResponse1> ConsultarNfsePorFaixaAsync(ConsultarNfsePorFaixaRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/ConsultarNfsePorRps", ReplyAction="http://nfse.abrasf.org.br/nfse/ConsultarNfsePorRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoPrestadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(SubstituirNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(CancelarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(GerarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoTomadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsSincronoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorFaixaResponse))]
        ConsultarNfsePorRpsResponse1 ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/ConsultarNfsePorRps", ReplyAction="http://nfse.abrasf.org.br/nfse/ConsultarNfsePorRpsResponse")]
        System.Threading.Tasks.Task<ConsultarNfsePorRpsResponse1> ConsultarNfsePorRpsAsync(ConsultarNfsePorRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/RecepcionarLoteRps", ReplyAction="http://nfse.abrasf.org.br/nfse/RecepcionarLoteRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoPrestadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(SubstituirNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(CancelarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(GerarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoTomadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsSincronoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorFaixaResponse))]
        RecepcionarLoteRpsResponse1 RecepcionarLoteRps(RecepcionarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/RecepcionarLoteRps", ReplyAction="http://nfse.abrasf.org.br/nfse/RecepcionarLoteRpsResponse")]
        System.Threading.Tasks.Task<RecepcionarLoteRpsResponse1> RecepcionarLoteRpsAsync(RecepcionarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/GerarNfse", ReplyAction="http://nfse.abrasf.org.br/nfse/GerarNfseResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoPrestadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(SubstituirNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(CancelarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(GerarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoTomadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsSincronoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorFaixaResponse))]
        GerarNfseResponse1 GerarNfse(GerarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/GerarNfse", ReplyAction="http://nfse.abrasf.org.br/nfse/GerarNfseResponse")]
        System.Threading.Tasks.Task<GerarNfseResponse1> GerarNfseAsync(GerarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/SubstituirNfse", ReplyAction="http://nfse.abrasf.org.br/nfse/SubstituirNfseResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoPrestadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(SubstituirNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(CancelarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(GerarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoTomadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsSincronoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorFaixaResponse))]
        SubstituirNfseResponse1 SubstituirNfse(SubstituirNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/SubstituirNfse", ReplyAction="http://nfse.abrasf.org.br/nfse/SubstituirNfseResponse")]
        System.Threading.Tasks.Task<SubstituirNfseResponse1> SubstituirNfseAsync(SubstituirNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/ConsultarNfseServicoPrestado", ReplyAction="http://nfse.abrasf.org.br/nfse/ConsultarNfseServicoPrestadoResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoPrestadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(SubstituirNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(CancelarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(GerarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoTomadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsSincronoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorFaixaResponse))]
        ConsultarNfseServicoPrestadoResponse1 ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestadoRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/ConsultarNfseServicoPrestado", ReplyAction="http://nfse.abrasf.org.br/nfse/ConsultarNfseServicoPrestadoResponse")]
        System.Threading.Tasks.Task<ConsultarNfseServicoPrestadoResponse1> ConsultarNfseServicoPrestadoAsync(ConsultarNfseServicoPrestadoRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/ConsultarNfseServicoTomado", ReplyAction="http://nfse.abrasf.org.br/nfse/ConsultarNfseServicoTomadoResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoPrestadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(SubstituirNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(CancelarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(GerarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoTomadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsSincronoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorFaixaResponse))]
        ConsultarNfseServicoTomadoResponse1 ConsultarNfseServicoTomado(ConsultarNfseServicoTomadoRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/ConsultarNfseServicoTomado", ReplyAction="http://nfse.abrasf.org.br/nfse/ConsultarNfseServicoTomadoResponse")]
        System.Threading.Tasks.Task<ConsultarNfseServicoTomadoResponse1> ConsultarNfseServicoTomadoAsync(ConsultarNfseServicoTomadoRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/RecepcionarLoteRpsSincrono", ReplyAction="http://nfse.abrasf.org.br/nfse/RecepcionarLoteRpsSincronoResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoPrestadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(SubstituirNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(CancelarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(GerarNfseResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfseServicoTomadoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarLoteRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(RecepcionarLoteRpsSincronoResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorRpsResponse))]
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(ConsultarNfsePorFaixaResponse))]
        RecepcionarLoteRpsSincronoResponse1 RecepcionarLoteRpsSincrono(RecepcionarLoteRpsSincronoRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://nfse.abrasf.org.br/RecepcionarLoteRpsSincrono", ReplyAction="http://nfse.abrasf.org.br/nfse/RecepcionarLoteRpsSincronoResponse")]
        System.Threading.Tasks.Task<RecepcionarLoteRpsSincronoResponse1> RecepcionarLoteRpsSincronoAsync(RecepcionarLoteRpsSincronoRequest request);
    }
}

#pragma warning restore 1591
