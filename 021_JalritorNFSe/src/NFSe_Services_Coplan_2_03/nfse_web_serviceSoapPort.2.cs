namespace Jalritor.NFS_e.NFSe_Services_Coplan_2_03 {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="Tributario", ConfigurationName="NFSe_Services_Coplan_2_03.nfse_web_serviceSoapPort")]
    public interface nfse_web_serviceSoapPort {
        
        // CODEGEN: Generating message contract since the wrapper namespace (Tributario) of message RECEPCIONARLOTERPSRequest does not match the default value ()
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.RECEPCIONARLOTERPS", ReplyAction="*")]
        RECEPCIONARLOTERPSResponse RECEPCIONARLOTERPS(RECEPCIONARLOTERPSRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.RECEPCIONARLOTERPS", ReplyAction="*")]
        System.Threading.Tasks.Task<RECEPCIONARLOTERPSResponse> RECEPCIONARLOTERPSAsync(RECEPCIONARLOTERPSRequest request);
        
        // CODEGEN: Generating message contract since the wrapper namespace (Tributario) of message GERARNFSERequest does not match the default value ()
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.GERARNFSE", ReplyAction="*")]
        GERARNFSEResponse GERARNFSE(GERARNFSERequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.GERARNFSE", ReplyAction="*")]
        System.Threading.Tasks.Task<GERARNFSEResponse> GERARNFSEAsync(GERARNFSERequest request);
        
        // CODEGEN: Generating message contract since the wrapper namespace (Tributario) of message RECEPCIONARLOTERPSSINCRONORequest does not match the default value ()
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.RECEPCIONARLOTERPSSINCRONO", ReplyAction="*")]
        RECEPCIONARLOTERPSSINCRONOResponse RECEPCIONARLOTERPSSINCRONO(RECEPCIONARLOTERPSSINCRONORequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.RECEPCIONARLOTERPSSINCRONO", ReplyAction="*")]
        System.Threading.Tasks.Task<RECEPCIONARLOTERPSSINCRONOResponse> RECEPCIONARLOTERPSSINCRONOAsync(RECEPCIONARLOTERPSSINCRONORequest request);
        
        // CODEGEN: Generating message contract since the wrapper namespace (Tributario) of message CANCELARNFSERequest does not match the default value ()
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CANCELARNFSE", ReplyAction="*")]
        CANCELARNFSEResponse CANCELARNFSE(CANCELARNFSERequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CANCELARNFSE", ReplyAction="*")]
        System.Threading.Tasks.Task<CANCELARNFSEResponse> CANCELARNFSEAsync(CANCELARNFSERequest request);
        
        // CODEGEN: Generating message contract since the wrapper namespace (Tributario) of message CONSULTARLOTERPSRequest does not match the default value ()
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CONSULTARLOTERPS", ReplyAction="*")]
        CONSULTARLOTERPSResponse CONSULTARLOTERPS(CONSULTARLOTERPSRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CONSULTARLOTERPS", ReplyAction="*")]
        System.Threading.Tasks.Task<CONSULTARLOTERPSResponse> CONSULTARLOTERPSAsync(CONSULTARLOTERPSRequest request);
        
        // CODEGEN: Generating message contract since the wrapper namespace (Tributario) of message CONSULTARNFSEFAIXARequest does not match the default value ()
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CONSULTARNFSEFAIXA", ReplyAction="*")]
        CONSULTARNFSEFAIXAResponse CONSULTARNFSEFAIXA(CONSULTARNFSEFAIXARequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CONSULTARNFSEFAIXA", ReplyAction="*")]
        System.Threading.Tasks.Task<CONSULTARNFSEFAIXAResponse> CONSULTARNFSEFAIXAAsync(CONSULTARNFSEFAIXARequest request);
        
        // CODEGEN: Generating message contract since the wrapper namespace (Tributario) of message CONSULTARNFSEPORRPSRequest does not match the default value ()
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CONSULTARNFSEPORRPS", ReplyAction="*")]
        CONSULTARNFSEPORRPSResponse CONSULTARNFSEPORRPS(CONSULTARNFSEPORRPSRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CONSULTARNFSEPORRPS", ReplyAction="*")]
        System.Threading.Tasks.Task<CONSULTARNFSEPORRPSResponse> CONSULTARNFSEPORRPSAsync(CONSULTARNFSEPORRPSRequest request);
        
        // CODEGEN: Generating message contract since the wrapper namespace (Tributario) of message CONSULTARNFSESERVICOPRESTADORequest does not match the default value ()
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CONSULTARNFSESERVICOPRESTADO", ReplyAction="*")]
        CONSULTARNFSESERVICOPRESTADOResponse CONSULTARNFSESERVICOPRESTADO(CONSULTARNFSESERVICOPRESTADORequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CONSULTARNFSESERVICOPRESTADO", ReplyAction="*")]
        System.Threading.Tasks.Task<CONSULTARNFSESERVICOPRESTADOResponse> CONSULTARNFSESERVICOPRESTADOAsync(CONSULTARNFSESERVICOPRESTADORequest request);
        
        // CODEGEN: Generating message contract since the wrapper namespace (Tributario) of message CONSULTARNFSESERVICOTOMADORequest does not match the default value ()
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CONSULTARNFSESERVICOTOMADO", ReplyAction="*")]
        CONSULTARNFSESERVICOTOMADOResponse CONSULTARNFSESERVICOTOMADO(CONSULTARNFSESERVICOTOMADORequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.CONSULTARNFSESERVICOTOMADO", ReplyAction="*")]
        System.Threading.Tasks.Task<CONSULTARNFSESERVICOTOMADOResponse> CONSULTARNFSESERVICOTOMADOAsync(CONSULTARNFSESERVICOTOMADORequest request);
        
        // CODEGEN: Generating message contract since the wrapper namespace (Tributario) of message SUBSTITUIRNFSERequest does not match the default value ()
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.SUBSTITUIRNFSE", ReplyAction="*")]
        SUBSTITUIRNFSEResponse SUBSTITUIRNFSE(SUBSTITUIRNFSERequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="Tributarioaction/ANFSE_WEB_SERVICE.SUBSTITUIRNFSE", ReplyAction="*")]
        System.Threading.Tasks.Task<SUBSTITUIRNFSEResponse> SUBSTITUIRNFSEAsync(SUBSTITUIRNFSERequest request);
    }
}
