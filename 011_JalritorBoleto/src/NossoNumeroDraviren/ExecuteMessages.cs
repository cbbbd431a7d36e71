// The request and response messages of the nosso número service's Execute operation, which the
// proxy (WSNossoNumeroSoapPort, WSNossoNumeroSoapPortClient) calls and which were missing from it.
namespace Jalritor.Boleto.NossoNumeroDraviren {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public class ExecuteRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="WSNossoNumero.Execute", Namespace="KB_GEO16_Homolog_Full", Order=0)]
        public Jalritor.Boleto.NossoNumeroDraviren.ExecuteRequestBody Body;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="KB_GEO16_Homolog_Full")]
    public class ExecuteRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string Usuario;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string Senha;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string Cnpjemissor;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=3)]
        public string Operacao;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public int Numeronota;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public short Quantparcelas;
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public class ExecuteResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="WSNossoNumero.ExecuteResponse", Namespace="KB_GEO16_Homolog_Full", Order=0)]
        public Jalritor.Boleto.NossoNumeroDraviren.ExecuteResponseBody Body;
    }
    
    [System.Serializable]
    [System.Runtime.Serialization.DataContractAttribute(Name="Messages.Message", Namespace="GeneXus")]
    public class GeneXusCommonMessagesMessage {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string Id;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public byte Type;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string Description;
    }
}
