using System.Net.Http;
using System.ServiceModel;

namespace Jalritor.NFS_e.NFSe_Services_Coplan_2_03 {
    /// <summary>
    /// Message contract for the second provider's service: wrapped under the
    /// nfse_web_service.RECEPCIONARLOTERPS element in namespace Tributario, so the wrapper and
    /// member names must match the service's schema exactly.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.RECEPCIONARLOTERPS", WrapperNamespace="Tributario", IsWrapped=true)]
    public class RECEPCIONARLOTERPSRequest {
        
        /// <summary>
        /// Name sets the XML element, so the trailing 1 on the field name never goes on the wire.
        /// </summary>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Name="Recepcionarloterpsrequest", Namespace="Tributario", Order=0)]
        public input Recepcionarloterpsrequest1;

        public RECEPCIONARLOTERPSRequest() {
        }

        /// <summary>
        /// Parameterised constructor for client code; the empty one above is needed by the
        /// serializer.
        /// </summary>
        public RECEPCIONARLOTERPSRequest(input Recepcionarloterpsrequest1) {
            this.Recepcionarloterpsrequest1 = Recepcionarloterpsrequest1;
        }
    }

    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.RECEPCIONARLOTERPSResponse", WrapperNamespace="Tributario", IsWrapped=true)]
    public class RECEPCIONARLOTERPSResponse {
        
        /// <summary>
        /// Response element names end in lowercase "response"; a case change here would leave the
        /// field null on deserialisation.
        /// </summary>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Name="Recepcionarloterpsresponse", Namespace="Tributario", Order=0)]
        public output Recepcionarloterpsresponse1;

        public RECEPCIONARLOTERPSResponse() {
        }

        public RECEPCIONARLOTERPSResponse(output Recepcionarloterpsresponse1) {
            this.Recepcionarloterpsresponse1 = Recepcionarloterpsresponse1;
        }
    }

    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.GERARNFSE", WrapperNamespace="Tributario", IsWrapped=true)]
    public class GERARNFSERequest {
        
        /// <summary>
        /// Every request in this namespace wraps the same input type; only the wrapper and element
        /// names tell the operations apart.
        /// </summary>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Name="Gerarnfserequest", Namespace="Tributario", Order=0)]
        public input Gerarnfserequest1;

        public GERARNFSERequest() {
        }

        public GERARNFSERequest(input Gerarnfserequest1) {
            this.Gerarnfserequest1 = Gerarnfserequest1;
        }
    }

    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.GERARNFSEResponse", WrapperNamespace="Tributario", IsWrapped=true)]
    public class GERARNFSEResponse {
        
        [global::System.ServiceModel.MessageBodyMemberAttribute(Name="Gerarnfseresponse", Namespace="Tributario", Order=0)]
        public output Gerarnfseresponse1;

        public GERARNFSEResponse() {
        }

        public GERARNFSEResponse(output Gerarnfseresponse1) {
            this.Gerarnfseresponse1 = Gerarnfseresponse1;
        }
    }

    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.RECEPCIONARLOTERPSSINCRONO", WrapperNamespace="Tributario", IsWrapped=true)]
    public class RECEPCIONARLOTERPSSINCRONORequest {
        
        /// <summary>
        /// The synchronous batch is a separate operation from RECEPCIONARLOTERPS even though it
        /// carries the same input type.
        /// </summary>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Name="Recepcionarloterpssincronorequest", Namespace="Tributario", Order=0)]
        public input Recepcionarloterpssincronorequest1;

        public RECEPCIONARLOTERPSSINCRONORequest() {
        }

        public RECEPCIONARLOTERPSSINCRONORequest(input Recepcionarloterpssincronorequest1) {
            this.Recepcionarloterpssincronorequest1 = Recepcionarloterpssincronorequest1;
        }
    }

    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.RECEPCIONARLOTERPSSINCRONOResponse", WrapperNamespace="Tributario", IsWrapped=true)]
    public class RECEPCIONARLOTERPSSINCRONOResponse {
        
        /// <summary>
        /// Carries the output type shared by every response, which only this element name sets
        /// apart.
        /// </summary>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Name="Recepcionarloterpssincronoresponse", Namespace="Tributario", Order=0)]
        public output Recepcionarloterpssincronoresponse1;

        public RECEPCIONARLOTERPSSINCRONOResponse() {
        }

        public RECEPCIONARLOTERPSSINCRONOResponse(output Recepcionarloterpssincronoresponse1) {
            this.Recepcionarloterpssincronoresponse1 = Recepcionarloterpssincronoresponse1;
        }
    }

    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.CANCELARNFSE", WrapperNamespace="Tributario", IsWrapped=true)]
    public class CANCELARNFSERequest {
        
        /// <summary>
        /// Cancellation sends the same input shape as the other operations.
        /// </summary>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Name="Cancelarnfserequest", Namespace="Tributario", Order=0)]
        public input Cancelarnfserequest1;

        public CANCELARNFSERequest() {
        }

        public CANCELARNFSERequest(input Cancelarnfserequest1) {
            this.Cancelarnfserequest1 = Cancelarnfserequest1;
        }
    }

    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.CANCELARNFSEResponse", WrapperNamespace="Tributario", IsWrapped=true)]
    public class CANCELARNFSEResponse {
        
        [global::System.ServiceModel.MessageBodyMemberAttribute(Name="Cancelarnfseresponse", Namespace="Tributario", Order=0)]
        public output Cancelarnfseresponse1;

        public CANCELARNFSEResponse() {
        }

        public CANCELARNFSEResponse(output Cancelarnfseresponse1) {
            this.Cancelarnfseresponse1 = Cancelarnfseresponse1;
        }
    }

    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.CONSULTARLOTERPS", WrapperNamespace="Tributario", IsWrapped=true)]
    public class CONSULTARLOTERPSRequest {
        
        /// <summary>
        /// Batch query; the wrapper name alone selects the operation on the service.
        /// </summary>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Name="Consultarloterpsrequest", Namespace="Tributario", Order=0)]
        public input Consultarloterpsrequest1;

        public CONSULTARLOTERPSRequest() {
        }

        public CONSULTARLOTERPSRequest(input Consultarloterpsrequest1) {
            this.Consultarloterpsrequest1 = Consultarloterpsrequest1;
        }
    }

    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.CONSULTARLOTERPSResponse", WrapperNamespace="Tributario", IsWrapped=true)]
    public class CONSULTARLOTERPSResponse {
        
        [global::System.ServiceModel.MessageBodyMemberAttribute(Name="Consultarloterpsresponse", Namespace="Tributario", Order=0)]
        public output Consultarloterpsresponse1;

        public CONSULTARLOTERPSResponse() {
        }

        public CONSULTARLOTERPSResponse(output Consultarloterpsresponse1) {
            this.Consultarloterpsresponse1 = Consultarloterpsresponse1;
        }
    }

#if COPLAN_CONSULTARNFSEFAIXA_REPEAT // repeat of the class in nfse_web_serviceSoapPort.cs, which builds
    /// <summary>
    /// The wrapper is CONSULTARNFSEFAIXA, but the body element takes the field's name,
    /// Consultarnfseporfaixarequest, because no Name is set.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="nfse_web_service.CONSULTARNFSEFAIXA", WrapperNamespace="Tributario", IsWrapped=true)]
    public class CONSULTARNFSEFAIXARequest {
        
        /// <summary>
        /// With no Name given, renaming this field changes the XML element and breaks the contract.
        /// </summary>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="Tributario", Order=0)]
        public input Consultarnfseporfaixarequest;

        public CONSULTARNFSEFAIXARequest() {
        }

        public CONSULTARNFSEFAIXARequest(input Consultarnfseporfaixarequest) {
            this.Consultarnfseporfaixarequest = Consultarnfseporfaixarequest;
        }
    }
#endif
}
