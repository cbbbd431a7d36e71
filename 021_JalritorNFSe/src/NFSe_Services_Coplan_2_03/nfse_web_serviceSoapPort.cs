namespace Jalritor.NFS_e.NFSe_Services_Coplan_2_03 {

    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "nfse_web_service.CONSULTARNFSEFAIXA", WrapperNamespace = "Tribut" +
        "ario", IsWrapped = true)]
    public partial class CONSULTARNFSEFAIXARequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "Tributario", Order = 0)]
        [System.Xml.Serialization.XmlElementAttribute("Consultarnfseporfaixarequest")]
        public input Consultarnfseporfaixarequest;
        
        public CONSULTARNFSEFAIXARequest() {
        }
        
        public CONSULTARNFSEFAIXARequest(input Consultarnfseporfaixarequest) {
            this.Consultarnfseporfaixarequest = Consultarnfseporfaixarequest;
        }
    }
    
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "nfse_web_service.CONSULTARNFSEFAIXAResponse", WrapperNamespace = "Tribut" +
        "ario", IsWrapped = true)]
    public partial class CONSULTARNFSEFAIXAResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "Tributario", Order = 0)]
        public output Consultarnfseporfaixaresponse;
        
        public CONSULTARNFSEFAIXAResponse() {
        }
        
        public CONSULTARNFSEFAIXAResponse(output Consultarnfseporfaixaresponse) {
            this.Consultarnfseporfaixaresponse = Consultarnfseporfaixaresponse;
        }
    }
    
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "nfse_web_service.CONSULTARNFSEPORRPS", WrapperNamespace = "Tributario", IsWrapped = true)]
    public partial class CONSULTARNFSEPORRPSRequest {
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "Consultarnfseporrpsrequest", Namespace = "Tributario", Order = 0)]
        public input Consultarnfseporrpsrequest1;
        
        public CONSULTARNFSEPORRPSRequest() {
        }
        
        public CONSULTARNFSEPORRPSRequest(input Consultarnfseporrpsrequest1) {
            this.Consultarnfseporrpsrequest1 = Consultarnfseporrpsrequest1;
        }
    }
    
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "nfse_web_service.CONSULTARNFSEPORRPSResponse", WrapperNamespace = "Tribut" +
        "ario", IsWrapped = true)]
    public partial class CONSULTARNFSEPORRPSResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "Consultarnfseporrpsresponse", Namespace = "Tributario", Order = 0)]
        public output Consultarnfseporrpsresponse1;
        
        public CONSULTARNFSEPORRPSResponse() {
        }
        
        public CONSULTARNFSEPORRPSResponse(output Consultarnfseporrpsresponse1) {
            this.Consultarnfseporrpsresponse1 = Consultarnfseporrpsresponse1;
        }
    }
    
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "nfse_web_service.CONSULTARNFSESERVICOPRESTADO", WrapperNamespace = "Trib" +
        "utario", IsWrapped = true)]
    public partial class CONSULTARNFSESERVICOPRESTADORequest {
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "Consultarnfseservicoprestadorequest", Namespace = "Tributario", Order = 0)]
        public input Consultarnfseservicoprestadorequest1;
        
        public CONSULTARNFSESERVICOPRESTADORequest() {
        }
        
        public CONSULTARNFSESERVICOPRESTADORequest(input Consultarnfseservicoprestadorequest1) {
            this.Consultarnfseservicoprestadorequest1 = Consultarnfseservicoprestadorequest1;
        }
    }
    
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "nfse_web_service.CONSULTARNFSESERVICOPRESTADOResponse", WrapperNamespace = "Tributario", IsWrapped = true)]
    public partial class CONSULTARNFSESERVICOPRESTADOResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "Consultarnfseservicoprestadoresponse", Namespace = "Tributario", Order = 0)]
        public output Consultarnfseservicoprestadoresponse1;
        
        public CONSULTARNFSESERVICOPRESTADOResponse() {
        }
        
        public CONSULTARNFSESERVICOPRESTADOResponse(output Consultarnfseservicoprestadoresponse1) {
            this.Consultarnfseservicoprestadoresponse1 = Consultarnfseservicoprestadoresponse1;
        }
    }
    
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "nfse_web_service.CONSULTARNFSESERVICOTOMADO", WrapperNamespace = "Tri" +
        "butario", IsWrapped = true)]
    public partial class CONSULTARNFSESERVICOTOMADORequest {
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "Consultarnfseservicotomadorequest", Namespace = "Tributario", Order = 0)]
        public input Consultarnfseservicotomadorequest1;
        
        public CONSULTARNFSESERVICOTOMADORequest() {
        }
        
        public CONSULTARNFSESERVICOTOMADORequest(input Consultarnfseservicotomadorequest1) {
            this.Consultarnfseservicotomadorequest1 = Consultarnfseservicotomadorequest1;
        }
    }
    
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "nfse_web_service.CONSULTARNFSESERVICOTOMADOResponse", WrapperNamespace = "Tributario", IsWrapped = true)]
    public partial class CONSULTARNFSESERVICOTOMADOResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "Consultarnfseservicotomadoresponse", Namespace = "Tributario", Order = 0)]
        public output Consultarnfseservicotomadoresponse1;
        
        public CONSULTARNFSESERVICOTOMADOResponse() {
        }
        
        public CONSULTARNFSESERVICOTOMADOResponse(output Consultarnfseservicotomadoresponse1) {
            this.Consultarnfseservicotomadoresponse1 = Consultarnfseservicotomadoresponse1;
        }
    }

    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "nfse_web_service.SUBSTITUIRNFSE", WrapperNamespace = "Tributario", IsWrapped = true)]
    public partial class SUBSTITUIRNFSERequest {

        [System.ServiceModel.MessageBodyMemberAttribute(Name="Substituirnfserequest", Namespace="Tributario", Order=0)]
        public input Substituirnfserequest1;
        
        public SUBSTITUIRNFSERequest() {
        }
        
        public SUBSTITUIRNFSERequest(input Substituirnfserequest1) {
            this.Substituirnfserequest1 = Substituirnfserequest1;
        }
    }
    
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "nfse_web_service.SUBSTITUIRNFSEResponse", WrapperNamespace = "Tributario", IsWrapped = true)]
    public partial class SUBSTITUIRNFSEResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="Substituirnfseresponse", Namespace="Tributario", Order=0)]
        public output Substituirnfseresponse1;
        
        public SUBSTITUIRNFSEResponse() {
        }
        
        public SUBSTITUIRNFSEResponse(output Substituirnfseresponse1) {
            this.Substituirnfseresponse1 = Substituirnfseresponse1;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public interface nfse_web_serviceSoapPort {
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem RECEPCIONARLOTERPSRequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="RECEPCIONARLOTERPS", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        [return: System.ServiceModel.MessageParameterAttribute(Name="Recepcionarloterpsresponse")]
        RECEPCIONARLOTERPSResponse RECEPCIONARLOTERPS(RECEPCIONARLOTERPSRequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem RECEPCIONARLOTERPSRequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="RECEPCIONARLOTERPS", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        System.Threading.Tasks.Task<RECEPCIONARLOTERPSResponse> RECEPCIONARLOTERPSAsync(RECEPCIONARLOTERPSRequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem GERARNFSERequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="GERARNFSE", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        [return: System.ServiceModel.MessageParameterAttribute(Name="Gerarnfseresponse")]
        GERARNFSEResponse GERARNFSE(GERARNFSERequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem GERARNFSERequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="GERARNFSE", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        System.Threading.Tasks.Task<GERARNFSEResponse> GERARNFSEAsync(GERARNFSERequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem RECEPCIONARLOTERPSSINCRONORequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="RECEPCIONARLOTERPSSINCRONO", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        [return: System.ServiceModel.MessageParameterAttribute(Name="Recepcionarloterpssincronoresponse")]
        RECEPCIONARLOTERPSSINCRONOResponse RECEPCIONARLOTERPSSINCRONO(RECEPCIONARLOTERPSSINCRONORequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem RECEPCIONARLOTERPSSINCRONORequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="RECEPCIONARLOTERPSSINCRONO", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        System.Threading.Tasks.Task<RECEPCIONARLOTERPSSINCRONOResponse> RECEPCIONARLOTERPSSINCRONOAsync(RECEPCIONARLOTERPSSINCRONORequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CANCELARNFSERequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CANCELARNFSE", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        [return: System.ServiceModel.MessageParameterAttribute(Name="Cancelarnfseresponse")]
        CANCELARNFSEResponse CANCELARNFSE(CANCELARNFSERequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CANCELARNFSERequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CANCELARNFSE", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        System.Threading.Tasks.Task<CANCELARNFSEResponse> CANCELARNFSEAsync(CANCELARNFSERequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CONSULTARLOTERPSRequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CONSULTARLOTERPS", ReplyAction="*")]

        [System.ServiceModel.XmlSerializerFormatAttribute()]
        [return: System.ServiceModel.MessageParameterAttribute(Name="Consultarloterpsresponse")]
        CONSULTARLOTERPSResponse CONSULTARLOTERPS(CONSULTARLOTERPSRequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CONSULTARLOTERPSRequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CONSULTARLOTERPS", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        System.Threading.Tasks.Task<CONSULTARLOTERPSResponse> CONSULTARLOTERPSAsync(CONSULTARLOTERPSRequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CONSULTARNFSEFAIXARequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CONSULTARNFSEFAIXA", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        [return: System.ServiceModel.MessageParameterAttribute(Name="Consultarnfseporfaixaresponse")]
        CONSULTARNFSEFAIXAResponse CONSULTARNFSEFAIXA(CONSULTARNFSEFAIXARequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CONSULTARNFSEFAIXARequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CONSULTARNFSEFAIXA", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        System.Threading.Tasks.Task<CONSULTARNFSEFAIXAResponse> CONSULTARNFSEFAIXAAsync(CONSULTARNFSEFAIXARequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CONSULTARNFSEPORRPSRequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CONSULTARNFSEPORRPS", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        [return: System.ServiceModel.MessageParameterAttribute(Name="Consultarnfseporrpsresponse")]
        CONSULTARNFSEPORRPSResponse CONSULTARNFSEPORRPS(CONSULTARNFSEPORRPSRequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CONSULTARNFSEPORRPSRequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CONSULTARNFSEPORRPS", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        System.Threading.Tasks.Task<CONSULTARNFSEPORRPSResponse> CONSULTARNFSEPORRPSAsync(CONSULTARNFSEPORRPSRequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CONSULTARNFSESERVICOPRESTADORequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CONSULTARNFSESERVICOPRESTADO", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        [return: System.ServiceModel.MessageParameterAttribute(Name="Consultarnfseservicoprestadoresponse")]
        CONSULTARNFSESERVICOPRESTADOResponse CONSULTARNFSESERVICOPRESTADO(CONSULTARNFSESERVICOPRESTADORequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CONSULTARNFSESERVICOPRESTADORequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CONSULTARNFSESERVICOPRESTADO", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        System.Threading.Tasks.Task<CONSULTARNFSESERVICOPRESTADOResponse> CONSULTARNFSESERVICOPRESTADOAsync(CONSULTARNFSESERVICOPRESTADORequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CONSULTARNFSESERVICOTOMADORequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CONSULTARNFSESERVICOTOMADO", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        [return: System.ServiceModel.MessageParameterAttribute(Name="Consultarnfseservicotomadoresponse")]
        CONSULTARNFSESERVICOTOMADOResponse CONSULTARNFSESERVICOTOMADO(CONSULTARNFSESERVICOTOMADORequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem CONSULTARNFSESERVICOTOMADORequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="CONSULTARNFSESERVICOTOMADO", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        System.Threading.Tasks.Task<CONSULTARNFSESERVICOTOMADOResponse> CONSULTARNFSESERVICOTOMADOAsync(CONSULTARNFSESERVICOTOMADORequest request);

        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem SUBSTITUIRNFSERequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="SUBSTITUIRNFSE", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        [return: System.ServiceModel.MessageParameterAttribute(Name="Substituirnfseresponse")]
        SUBSTITUIRNFSEResponse SUBSTITUIRNFSE(SUBSTITUIRNFSERequest request);
        
        // CODEGEN: Generação de um contrato de mensagem, pois o nome da mensagem SUBSTITUIRNFSERequest não é compatível com RPC.
        [System.ServiceModel.OperationContractAttribute(Action="SUBSTITUIRNFSE", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        System.Threading.Tasks.Task<SUBSTITUIRNFSEResponse> SUBSTITUIRNFSEAsync(SUBSTITUIRNFSERequest request);

    }

    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class nfse_web_serviceSoapPortClient : System.ServiceModel.ClientBase<nfse_web_serviceSoapPort>, nfse_web_serviceSoapPort {
        
        public nfse_web_serviceSoapPortClient() {
        }
        
        public nfse_web_serviceSoapPortClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public nfse_web_serviceSoapPortClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public nfse_web_serviceSoapPortClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public nfse_web_serviceSoapPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RECEPCIONARLOTERPSResponse nfse_web_serviceSoapPort.RECEPCIONARLOTERPS(RECEPCIONARLOTERPSRequest request) {
            return base.Channel.RECEPCIONARLOTERPS(request);
        }
        
        public output RECEPCIONARLOTERPS(input Recepcionarloterpsrequest1) {
            RECEPCIONARLOTERPSRequest inValue = new RECEPCIONARLOTERPSRequest();
            inValue.Recepcionarloterpsrequest1 = Recepcionarloterpsrequest1;
            RECEPCIONARLOTERPSResponse retVal = ((nfse_web_serviceSoapPort)(this)).RECEPCIONARLOTERPS(inValue);
            return retVal.Recepcionarloterpsresponse1;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RECEPCIONARLOTERPSResponse> nfse_web_serviceSoapPort.RECEPCIONARLOTERPSAsync(RECEPCIONARLOTERPSRequest request) {
            return base.Channel.RECEPCIONARLOTERPSAsync(request);
        }
        
        public System.Threading.Tasks.Task<RECEPCIONARLOTERPSResponse> RECEPCIONARLOTERPSAsync(input Recepcionarloterpsrequest1) {
            RECEPCIONARLOTERPSRequest inValue = new RECEPCIONARLOTERPSRequest();
            inValue.Recepcionarloterpsrequest1 = Recepcionarloterpsrequest1;
            return ((nfse_web_serviceSoapPort)(this)).RECEPCIONARLOTERPSAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GERARNFSEResponse nfse_web_serviceSoapPort.GERARNFSE(GERARNFSERequest request) {
            return base.Channel.GERARNFSE(request);
        }
        
        public output GERARNFSE(input Gerarnfserequest1) {
            GERARNFSERequest inValue = new GERARNFSERequest();
            inValue.Gerarnfserequest1 = Gerarnfserequest1;
            GERARNFSEResponse retVal = ((nfse_web_serviceSoapPort)(this)).GERARNFSE(inValue);
            return retVal.Gerarnfseresponse1;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GERARNFSEResponse> nfse_web_serviceSoapPort.GERARNFSEAsync(GERARNFSERequest request) {
            return base.Channel.GERARNFSEAsync(request);
        }
        
        public System.Threading.Tasks.Task<GERARNFSEResponse> GERARNFSEAsync(input Gerarnfserequest1) {
            GERARNFSERequest inValue = new GERARNFSERequest();
            inValue.Gerarnfserequest1 = Gerarnfserequest1;
            return ((nfse_web_serviceSoapPort)(this)).GERARNFSEAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RECEPCIONARLOTERPSSINCRONOResponse nfse_web_serviceSoapPort.RECEPCIONARLOTERPSSINCRONO(RECEPCIONARLOTERPSSINCRONORequest request) {
            return base.Channel.RECEPCIONARLOTERPSSINCRONO(request);
        }
        
        public output RECEPCIONARLOTERPSSINCRONO(input Recepcionarloterpssincronorequest1) {
            RECEPCIONARLOTERPSSINCRONORequest inValue = new RECEPCIONARLOTERPSSINCRONORequest();
            inValue.Recepcionarloterpssincronorequest1 = Recepcionarloterpssincronorequest1;
            RECEPCIONARLOTERPSSINCRONOResponse retVal = ((nfse_web_serviceSoapPort)(this)).RECEPCIONARLOTERPSSINCRONO(inValue);
            return retVal.Recepcionarloterpssincronoresponse1;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RECEPCIONARLOTERPSSINCRONOResponse> nfse_web_serviceSoapPort.RECEPCIONARLOTERPSSINCRONOAsync(RECEPCIONARLOTERPSSINCRONORequest request) {
            return base.Channel.RECEPCIONARLOTERPSSINCRONOAsync(request);
        }
        
        public System.Threading.Tasks.Task<RECEPCIONARLOTERPSSINCRONOResponse> RECEPCIONARLOTERPSSINCRONOAsync(input Recepcionarloterpssincronorequest1) {
            RECEPCIONARLOTERPSSINCRONORequest inValue = new RECEPCIONARLOTERPSSINCRONORequest();
            inValue.Recepcionarloterpssincronorequest1 = Recepcionarloterpssincronorequest1;
            return ((nfse_web_serviceSoapPort)(this)).RECEPCIONARLOTERPSSINCRONOAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CANCELARNFSEResponse nfse_web_serviceSoapPort.CANCELARNFSE(CANCELARNFSERequest request) {
            return base.Channel.CANCELARNFSE(request);
        }
        
        public output CANCELARNFSE(input Cancelarnfserequest1) {
            CANCELARNFSERequest inValue = new CANCELARNFSERequest();
            inValue.Cancelarnfserequest1 = Cancelarnfserequest1;
            CANCELARNFSEResponse retVal = ((nfse_web_serviceSoapPort)(this)).CANCELARNFSE(inValue);
            return retVal.Cancelarnfseresponse1;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CANCELARNFSEResponse> nfse_web_serviceSoapPort.CANCELARNFSEAsync(CANCELARNFSERequest request) {
            return base.Channel.CANCELARNFSEAsync(request);
        }
        
        public System.Threading.Tasks.Task<CANCELARNFSEResponse> CANCELARNFSEAsync(input Cancelarnfserequest1) {
            CANCELARNFSERequest inValue = new CANCELARNFSERequest();
            inValue.Cancelarnfserequest1 = Cancelarnfserequest1;
            return ((nfse_web_serviceSoapPort)(this)).CANCELARNFSEAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CONSULTARLOTERPSResponse nfse_web_serviceSoapPort.CONSULTARLOTERPS(CONSULTARLOTERPSRequest request) {
            return base.Channel.CONSULTARLOTERPS(request);
        }
        
        public output CONSULTARLOTERPS(input Consultarloterpsrequest1) {
            CONSULTARLOTERPSRequest inValue = new CONSULTARLOTERPSRequest();
            inValue.Consultarloterpsrequest1 = Consultarloterpsrequest1;
            CONSULTARLOTERPSResponse retVal = ((nfse_web_serviceSoapPort)(this)).CONSULTARLOTERPS(inValue);
            return retVal.Consultarloterpsresponse1;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CONSULTARLOTERPSResponse> nfse_web_serviceSoapPort.CONSULTARLOTERPSAsync(CONSULTARLOTERPSRequest request) {
            return base.Channel.CONSULTARLOTERPSAsync(request);
        }
        
        public System.Threading.Tasks.Task<CONSULTARLOTERPSResponse> CONSULTARLOTERPSAsync(input Consultarloterpsrequest1) {
            CONSULTARLOTERPSRequest inValue = new CONSULTARLOTERPSRequest();
            inValue.Consultarloterpsrequest1 = Consultarloterpsrequest1;
            return ((nfse_web_serviceSoapPort)(this)).CONSULTARLOTERPSAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CONSULTARNFSEFAIXAResponse nfse_web_serviceSoapPort.CONSULTARNFSEFAIXA(CONSULTARNFSEFAIXARequest request) {
            return base.Channel.CONSULTARNFSEFAIXA(request);
        }
        
        public output CONSULTARNFSEFAIXA(input Consultarnfseporfaixarequest) {
            CONSULTARNFSEFAIXARequest inValue = new CONSULTARNFSEFAIXARequest();
            inValue.Consultarnfseporfaixarequest = Consultarnfseporfaixarequest;
            CONSULTARNFSEFAIXAResponse retVal = ((nfse_web_serviceSoapPort)(this)).CONSULTARNFSEFAIXA(inValue);
            return retVal.Consultarnfseporfaixaresponse;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CONSULTARNFSEFAIXAResponse> nfse_web_serviceSoapPort.CONSULTARNFSEFAIXAAsync(CONSULTARNFSEFAIXARequest request) {
            return base.Channel.CONSULTARNFSEFAIXAAsync(request);
        }
        
        public System.Threading.Tasks.Task<CONSULTARNFSEFAIXAResponse> CONSULTARNFSEFAIXAAsync(input Consultarnfseporfaixarequest) {
            CONSULTARNFSEFAIXARequest inValue = new CONSULTARNFSEFAIXARequest();
            inValue.Consultarnfseporfaixarequest = Consultarnfseporfaixarequest;
            return ((nfse_web_serviceSoapPort)(this)).CONSULTARNFSEFAIXAAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CONSULTARNFSEPORRPSResponse nfse_web_serviceSoapPort.CONSULTARNFSEPORRPS(CONSULTARNFSEPORRPSRequest request) {
            return base.Channel.CONSULTARNFSEPORRPS(request);
        }
        
        public output CONSULTARNFSEPORRPS(input Consultarnfseporrpsrequest1) {
            CONSULTARNFSEPORRPSRequest inValue = new CONSULTARNFSEPORRPSRequest();
            inValue.Consultarnfseporrpsrequest1 = Consultarnfseporrpsrequest1;
            CONSULTARNFSEPORRPSResponse retVal = ((nfse_web_serviceSoapPort)(this)).CONSULTARNFSEPORRPS(inValue);
            return retVal.Consultarnfseporrpsresponse1;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CONSULTARNFSEPORRPSResponse> nfse_web_serviceSoapPort.CONSULTARNFSEPORRPSAsync(CONSULTARNFSEPORRPSRequest request) {
            return base.Channel.CONSULTARNFSEPORRPSAsync(request);
        }
        
        public System.Threading.Tasks.Task<CONSULTARNFSEPORRPSResponse> CONSULTARNFSEPORRPSAsync(input Consultarnfseporrpsrequest1) {
            CONSULTARNFSEPORRPSRequest inValue = new CONSULTARNFSEPORRPSRequest();
            inValue.Consultarnfseporrpsrequest1 = Consultarnfseporrpsrequest1;
            return ((nfse_web_serviceSoapPort)(this)).CONSULTARNFSEPORRPSAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CONSULTARNFSESERVICOPRESTADOResponse nfse_web_serviceSoapPort.CONSULTARNFSESERVICOPRESTADO(CONSULTARNFSESERVICOPRESTADORequest request) {
            return base.Channel.CONSULTARNFSESERVICOPRESTADO(request);
        }
        
        public output CONSULTARNFSESERVICOPRESTADO(input Consultarnfseservicoprestadorequest1) {
            CONSULTARNFSESERVICOPRESTADORequest inValue = new CONSULTARNFSESERVICOPRESTADORequest();
            inValue.Consultarnfseservicoprestadorequest1 = Consultarnfseservicoprestadorequest1;
            CONSULTARNFSESERVICOPRESTADOResponse retVal = ((nfse_web_serviceSoapPort)(this)).CONSULTARNFSESERVICOPRESTADO(inValue);
            return retVal.Consultarnfseservicoprestadoresponse1;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CONSULTARNFSESERVICOPRESTADOResponse> nfse_web_serviceSoapPort.CONSULTARNFSESERVICOPRESTADOAsync(CONSULTARNFSESERVICOPRESTADORequest request) {
            return base.Channel.CONSULTARNFSESERVICOPRESTADOAsync(request);
        }
        
        public System.Threading.Tasks.Task<CONSULTARNFSESERVICOPRESTADOResponse> CONSULTARNFSESERVICOPRESTADOAsync(input Consultarnfseservicoprestadorequest1) {
            CONSULTARNFSESERVICOPRESTADORequest inValue = new CONSULTARNFSESERVICOPRESTADORequest();
            inValue.Consultarnfseservicoprestadorequest1 = Consultarnfseservicoprestadorequest1;
            return ((nfse_web_serviceSoapPort)(this)).CONSULTARNFSESERVICOPRESTADOAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CONSULTARNFSESERVICOTOMADOResponse nfse_web_serviceSoapPort.CONSULTARNFSESERVICOTOMADO(CONSULTARNFSESERVICOTOMADORequest request) {
            return base.Channel.CONSULTARNFSESERVICOTOMADO(request);
        }
        
        public output CONSULTARNFSESERVICOTOMADO(input Consultarnfseservicotomadorequest1) {
            CONSULTARNFSESERVICOTOMADORequest inValue = new CONSULTARNFSESERVICOTOMADORequest();
            inValue.Consultarnfseservicotomadorequest1 = Consultarnfseservicotomadorequest1;
            CONSULTARNFSESERVICOTOMADOResponse retVal = ((nfse_web_serviceSoapPort)(this)).CONSULTARNFSESERVICOTOMADO(inValue);
            return retVal.Consultarnfseservicotomadoresponse1;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CONSULTARNFSESERVICOTOMADOResponse> nfse_web_serviceSoapPort.CONSULTARNFSESERVICOTOMADOAsync(CONSULTARNFSESERVICOTOMADORequest request) {
            return base.Channel.CONSULTARNFSESERVICOTOMADOAsync(request);
        }
        
        public System.Threading.Tasks.Task<CONSULTARNFSESERVICOTOMADOResponse> CONSULTARNFSESERVICOTOMADOAsync(input Consultarnfseservicotomadorequest1) {
            CONSULTARNFSESERVICOTOMADORequest inValue = new CONSULTARNFSESERVICOTOMADORequest();
            inValue.Consultarnfseservicotomadorequest1 = Consultarnfseservicotomadorequest1;
            return ((nfse_web_serviceSoapPort)(this)).CONSULTARNFSESERVICOTOMADOAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SUBSTITUIRNFSEResponse nfse_web_serviceSoapPort.SUBSTITUIRNFSE(SUBSTITUIRNFSERequest request) {
            return base.Channel.SUBSTITUIRNFSE(request);
        }
        
        public output SUBSTITUIRNFSE(input Substituirnfserequest1) {
            SUBSTITUIRNFSERequest inValue = new SUBSTITUIRNFSERequest();
            inValue.Substituirnfserequest1 = Substituirnfserequest1;
            SUBSTITUIRNFSEResponse retVal = ((nfse_web_serviceSoapPort)(this)).SUBSTITUIRNFSE(inValue);
            return retVal.Substituirnfseresponse1;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<SUBSTITUIRNFSEResponse> nfse_web_serviceSoapPort.SUBSTITUIRNFSEAsync(SUBSTITUIRNFSERequest request) {
            return base.Channel.SUBSTITUIRNFSEAsync(request);
        }
        
        public System.Threading.Tasks.Task<SUBSTITUIRNFSEResponse> SUBSTITUIRNFSEAsync(input Substituirnfserequest1) {
            SUBSTITUIRNFSERequest inValue = new SUBSTITUIRNFSERequest();
            inValue.Substituirnfserequest1 = Substituirnfserequest1;
            return ((nfse_web_serviceSoapPort)(this)).SUBSTITUIRNFSEAsync(inValue);
        }
    }
}
