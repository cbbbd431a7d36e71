#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_EQUIPLANO_1_00 {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://services.enfsws.es", ConfigurationName="NFSe_Services_EQUIPLANO_1_00.EnfsPortType")]
    public interface EnfsPortType {
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esRecepcionarLoteRps", ReplyAction="urn:esRecepcionarLoteRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        esRecepcionarLoteRpsResponse esRecepcionarLoteRps(esRecepcionarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esRecepcionarLoteRps", ReplyAction="urn:esRecepcionarLoteRpsResponse")]
        System.Threading.Tasks.Task<esRecepcionarLoteRpsResponse> esRecepcionarLoteRpsAsync(esRecepcionarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esCancelarNfse", ReplyAction="urn:esCancelarNfseResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        esCancelarNfseResponse esCancelarNfse(esCancelarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esCancelarNfse", ReplyAction="urn:esCancelarNfseResponse")]
        System.Threading.Tasks.Task<esCancelarNfseResponse> esCancelarNfseAsync(esCancelarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esConsultarNfse", ReplyAction="urn:esConsultarNfseResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        esConsultarNfseResponse esConsultarNfse(esConsultarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esConsultarNfse", ReplyAction="urn:esConsultarNfseResponse")]
        System.Threading.Tasks.Task<esConsultarNfseResponse> esConsultarNfseAsync(esConsultarNfseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esConsultarLoteRps", ReplyAction="urn:esConsultarLoteRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        esConsultarLoteRpsResponse esConsultarLoteRps(esConsultarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esConsultarLoteRps", ReplyAction="urn:esConsultarLoteRpsResponse")]
        System.Threading.Tasks.Task<esConsultarLoteRpsResponse> esConsultarLoteRpsAsync(esConsultarLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esConsultarSituacaoLoteRps", ReplyAction="urn:esConsultarSituacaoLoteRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        esConsultarSituacaoLoteRpsResponse esConsultarSituacaoLoteRps(esConsultarSituacaoLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esConsultarSituacaoLoteRps", ReplyAction="urn:esConsultarSituacaoLoteRpsResponse")]
        System.Threading.Tasks.Task<esConsultarSituacaoLoteRpsResponse> esConsultarSituacaoLoteRpsAsync(esConsultarSituacaoLoteRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esStatusWebServices", ReplyAction="urn:esStatusWebServicesResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        esStatusWebServicesResponse1 esStatusWebServices(esStatusWebServicesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esStatusWebServices", ReplyAction="urn:esStatusWebServicesResponse")]
        System.Threading.Tasks.Task<esStatusWebServicesResponse1> esStatusWebServicesAsync(esStatusWebServicesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esConsultarNfsePorRps", ReplyAction="urn:esConsultarNfsePorRpsResponse")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name="return")]
        esConsultarNfsePorRpsResponse esConsultarNfsePorRps(esConsultarNfsePorRpsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:esConsultarNfsePorRps", ReplyAction="urn:esConsultarNfsePorRpsResponse")]
        System.Threading.Tasks.Task<esConsultarNfsePorRpsResponse> esConsultarNfsePorRpsAsync(esConsultarNfsePorRpsRequest request);
    }
}

#pragma warning restore 1591
