namespace Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0 {
    using System.Xml.Serialization;
    using System.CodeDom.Compiler;
    using System.ServiceModel;
    using System.ComponentModel;
    using System.Diagnostics;

    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [MessageContractAttribute(IsWrapped=false)]
    public class RecepcionarLoteRpsRequest
    {
        
        [MessageBodyMemberAttribute(Name="RecepcionarLoteRps", Namespace="http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.RecepcionarLoteRpsRequestBody Body;
        
        public RecepcionarLoteRpsRequest() {
        }
        
        public RecepcionarLoteRpsRequest(Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.RecepcionarLoteRpsRequestBody Body) {
            this.Body = Body;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="")]
    public class RecepcionarLoteRpsRequestBody
    {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string header;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string parameters;
        
        public RecepcionarLoteRpsRequestBody() {
        }
        
        public RecepcionarLoteRpsRequestBody(string header, string parameters) {
            this.header = header;
            this.parameters = parameters;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [MessageContractAttribute(IsWrapped=false)]
    public class RecepcionarLoteRpsResponse
    {
        
        [MessageBodyMemberAttribute(Name="RecepcionarLoteRpsResponse", Namespace="http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.RecepcionarLoteRpsResponseBody Body;
        
        public RecepcionarLoteRpsResponse() {
        }
        
        public RecepcionarLoteRpsResponse(Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.RecepcionarLoteRpsResponseBody Body) {
            this.Body = Body;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="")]
    public class RecepcionarLoteRpsResponseBody
    {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string @return;
        
        public RecepcionarLoteRpsResponseBody() {
        }
        
        public RecepcionarLoteRpsResponseBody(string @return) {
            this.@return = @return;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [MessageContractAttribute(IsWrapped=false)]
    public class ConsultarSituacaoLoteRpsRequest
    {
        
        [MessageBodyMemberAttribute(Name="ConsultarSituacaoLoteRps", Namespace="http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.ConsultarSituacaoLoteRpsRequestBody Body;
        
        public ConsultarSituacaoLoteRpsRequest() {
        }
        
        public ConsultarSituacaoLoteRpsRequest(Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.ConsultarSituacaoLoteRpsRequestBody Body) {
            this.Body = Body;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="")]
    public class ConsultarSituacaoLoteRpsRequestBody
    {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string header;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string parameters;
        
        public ConsultarSituacaoLoteRpsRequestBody() {
        }
        
        public ConsultarSituacaoLoteRpsRequestBody(string header, string parameters) {
            this.header = header;
            this.parameters = parameters;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [MessageContractAttribute(IsWrapped=false)]
    public class ConsultarSituacaoLoteRpsResponse
    {
        
        [MessageBodyMemberAttribute(Name="ConsultarSituacaoLoteRpsResponse", Namespace="http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.ConsultarSituacaoLoteRpsResponseBody Body;
        
        public ConsultarSituacaoLoteRpsResponse() {
        }
        
        public ConsultarSituacaoLoteRpsResponse(Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.ConsultarSituacaoLoteRpsResponseBody Body) {
            this.Body = Body;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="")]
    public class ConsultarSituacaoLoteRpsResponseBody
    {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string @return;
        
        public ConsultarSituacaoLoteRpsResponseBody() {
        }
        
        public ConsultarSituacaoLoteRpsResponseBody(string @return) {
            this.@return = @return;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [MessageContractAttribute(IsWrapped=false)]
    public class ConsultarNfsePorRpsRequest
    {
        
        [MessageBodyMemberAttribute(Name="ConsultarNfsePorRps", Namespace="http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.ConsultarNfsePorRpsRequestBody Body;
        
        public ConsultarNfsePorRpsRequest() {
        }
        
        public ConsultarNfsePorRpsRequest(Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.ConsultarNfsePorRpsRequestBody Body) {
            this.Body = Body;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="")]
    public class ConsultarNfsePorRpsRequestBody
    {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string header;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string parameters;
        
        public ConsultarNfsePorRpsRequestBody() {
        }
        
        public ConsultarNfsePorRpsRequestBody(string header, string parameters) {
            this.header = header;
            this.parameters = parameters;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [MessageContractAttribute(IsWrapped=false)]
    public class ConsultarNfsePorRpsResponse
    {
        
        [MessageBodyMemberAttribute(Name="ConsultarNfsePorRpsResponse", Namespace="http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", Order=0)]
        public Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.ConsultarNfsePorRpsResponseBody Body;
        
        public ConsultarNfsePorRpsResponse() {
        }
        
        public ConsultarNfsePorRpsResponse(Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0.ConsultarNfsePorRpsResponseBody Body) {
            this.Body = Body;
        }
    }
}
