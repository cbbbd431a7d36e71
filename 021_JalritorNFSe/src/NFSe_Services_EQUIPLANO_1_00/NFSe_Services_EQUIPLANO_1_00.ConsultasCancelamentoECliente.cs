namespace Jalritor.NFS_e.NFSe_Services_EQUIPLANO_1_00 {
    using System.Diagnostics;
    using System.ServiceModel;
    using System.Xml.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="esCancelarNfse", WrapperNamespace="http://services.enfsws.es", IsWrapped=true)]
    public class esCancelarNfseRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string nrVersaoXml;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string xml;
        
        public esCancelarNfseRequest() {
        }
        
        public esCancelarNfseRequest(string nrVersaoXml, string xml) {
            this.nrVersaoXml = nrVersaoXml;
            this.xml = xml;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="esCancelarNfseResponse", WrapperNamespace="http://services.enfsws.es", IsWrapped=true)]
    public class esCancelarNfseResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string @return;
        
        public esCancelarNfseResponse() {
        }
        
        public esCancelarNfseResponse(string @return) {
            this.@return = @return;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="esConsultarNfse", WrapperNamespace="http://services.enfsws.es", IsWrapped=true)]
    public class esConsultarNfseRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string nrVersaoXml;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string xml;
        
        public esConsultarNfseRequest() {
        }
        
        public esConsultarNfseRequest(string nrVersaoXml, string xml) {
            this.nrVersaoXml = nrVersaoXml;
            this.xml = xml;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="esConsultarNfseResponse", WrapperNamespace="http://services.enfsws.es", IsWrapped=true)]
    public class esConsultarNfseResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string @return;
        
        public esConsultarNfseResponse() {
        }
        
        public esConsultarNfseResponse(string @return) {
            this.@return = @return;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="esConsultarLoteRps", WrapperNamespace="http://services.enfsws.es", IsWrapped=true)]
    public class esConsultarLoteRpsRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string nrVersaoXml;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string xml;
        
        public esConsultarLoteRpsRequest() {
        }
        
        public esConsultarLoteRpsRequest(string nrVersaoXml, string xml) {
            this.nrVersaoXml = nrVersaoXml;
            this.xml = xml;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="esConsultarLoteRpsResponse", WrapperNamespace="http://services.enfsws.es", IsWrapped=true)]
    public class esConsultarLoteRpsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string @return;
        
        public esConsultarLoteRpsResponse() {
        }
        
        public esConsultarLoteRpsResponse(string @return) {
            this.@return = @return;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="esConsultarSituacaoLoteRps", WrapperNamespace="http://services.enfsws.es", IsWrapped=true)]
    public class esConsultarSituacaoLoteRpsRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string nrVersaoXml;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string xml;
        
        public esConsultarSituacaoLoteRpsRequest() {
        }
        
        public esConsultarSituacaoLoteRpsRequest(string nrVersaoXml, string xml) {
            this.nrVersaoXml = nrVersaoXml;
            this.xml = xml;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="esConsultarSituacaoLoteRpsResponse", WrapperNamespace="http://services.enfsws.es", IsWrapped=true)]
    public class esConsultarSituacaoLoteRpsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string @return;
        
        public esConsultarSituacaoLoteRpsResponse() {
        }
        
        public esConsultarSituacaoLoteRpsResponse(string @return) {
            this.@return = @return;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public class esStatusWebServicesRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        public object esStatusWebServices;
        
        public esStatusWebServicesRequest() {
        }
        
        public esStatusWebServicesRequest(object esStatusWebServices) {
            this.esStatusWebServices = esStatusWebServices;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public class esStatusWebServicesResponse1 {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        public esStatusWebServicesResponse esStatusWebServicesResponse;
        
        public esStatusWebServicesResponse1() {
        }
        
        public esStatusWebServicesResponse1(esStatusWebServicesResponse esStatusWebServicesResponse) {
            this.esStatusWebServicesResponse = esStatusWebServicesResponse;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "esConsultarNfsePorRps", WrapperNamespace = "http://services.enfsws.es", IsWrapped = true)]
    public class esConsultarNfsePorRpsRequest
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://services.enfsws.es", Order = 0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string nrVersaoXml;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://services.enfsws.es", Order = 1)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string xml;

        public esConsultarNfsePorRpsRequest()
        {
        }

        public esConsultarNfsePorRpsRequest(string nrVersaoXml, string xml)
        {
            this.nrVersaoXml = nrVersaoXml;
            this.xml = xml;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName = "esConsultarNfsePorRpsResponse", WrapperNamespace = "http://services.enfsws.es", IsWrapped = true)]
    public class esConsultarNfsePorRpsResponse
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://services.enfsws.es", Order = 0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string @return;

        public esConsultarNfsePorRpsResponse()
        {
        }

        public esConsultarNfsePorRpsResponse(string @return)
        {
            this.@return = @return;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class EnfsPortTypeClient : System.ServiceModel.ClientBase<EnfsPortType>, EnfsPortType {
        public EnfsPortTypeClient() {
        }
        
        public EnfsPortTypeClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public EnfsPortTypeClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public EnfsPortTypeClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public EnfsPortTypeClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        esRecepcionarLoteRpsResponse EnfsPortType.esRecepcionarLoteRps(esRecepcionarLoteRpsRequest request) {
            return base.Channel.esRecepcionarLoteRps(request);
        }
        
        public string esRecepcionarLoteRps(string nrVersaoXml, string xml) {
            esRecepcionarLoteRpsRequest inValue = new esRecepcionarLoteRpsRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            esRecepcionarLoteRpsResponse retVal = ((EnfsPortType)(this)).esRecepcionarLoteRps(inValue);
            return retVal.@return;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<esRecepcionarLoteRpsResponse> EnfsPortType.esRecepcionarLoteRpsAsync(esRecepcionarLoteRpsRequest request) {
            return base.Channel.esRecepcionarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<esRecepcionarLoteRpsResponse> esRecepcionarLoteRpsAsync(string nrVersaoXml, string xml) {
            esRecepcionarLoteRpsRequest inValue = new esRecepcionarLoteRpsRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            return ((EnfsPortType)(this)).esRecepcionarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        esCancelarNfseResponse EnfsPortType.esCancelarNfse(esCancelarNfseRequest request) {
            return base.Channel.esCancelarNfse(request);
        }
        
        public string esCancelarNfse(string nrVersaoXml, string xml) {
            esCancelarNfseRequest inValue = new esCancelarNfseRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            esCancelarNfseResponse retVal = ((EnfsPortType)(this)).esCancelarNfse(inValue);
            return retVal.@return;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<esCancelarNfseResponse> EnfsPortType.esCancelarNfseAsync(esCancelarNfseRequest request) {
            return base.Channel.esCancelarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<esCancelarNfseResponse> esCancelarNfseAsync(string nrVersaoXml, string xml) {
            esCancelarNfseRequest inValue = new esCancelarNfseRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            return ((EnfsPortType)(this)).esCancelarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        esConsultarNfseResponse EnfsPortType.esConsultarNfse(esConsultarNfseRequest request) {
            return base.Channel.esConsultarNfse(request);
        }
        
        public string esConsultarNfse(string nrVersaoXml, string xml) {
            esConsultarNfseRequest inValue = new esConsultarNfseRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            esConsultarNfseResponse retVal = ((EnfsPortType)(this)).esConsultarNfse(inValue);
            return retVal.@return;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<esConsultarNfseResponse> EnfsPortType.esConsultarNfseAsync(esConsultarNfseRequest request) {
            return base.Channel.esConsultarNfseAsync(request);
        }
        
        public System.Threading.Tasks.Task<esConsultarNfseResponse> esConsultarNfseAsync(string nrVersaoXml, string xml) {
            esConsultarNfseRequest inValue = new esConsultarNfseRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            return ((EnfsPortType)(this)).esConsultarNfseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        esConsultarLoteRpsResponse EnfsPortType.esConsultarLoteRps(esConsultarLoteRpsRequest request) {
            return base.Channel.esConsultarLoteRps(request);
        }
        
        public string esConsultarLoteRps(string nrVersaoXml, string xml) {
            esConsultarLoteRpsRequest inValue = new esConsultarLoteRpsRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            esConsultarLoteRpsResponse retVal = ((EnfsPortType)(this)).esConsultarLoteRps(inValue);
            return retVal.@return;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<esConsultarLoteRpsResponse> EnfsPortType.esConsultarLoteRpsAsync(esConsultarLoteRpsRequest request) {
            return base.Channel.esConsultarLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<esConsultarLoteRpsResponse> esConsultarLoteRpsAsync(string nrVersaoXml, string xml) {
            esConsultarLoteRpsRequest inValue = new esConsultarLoteRpsRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            return ((EnfsPortType)(this)).esConsultarLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        esConsultarSituacaoLoteRpsResponse EnfsPortType.esConsultarSituacaoLoteRps(esConsultarSituacaoLoteRpsRequest request) {
            return base.Channel.esConsultarSituacaoLoteRps(request);
        }
        
        public string esConsultarSituacaoLoteRps(string nrVersaoXml, string xml) {
            esConsultarSituacaoLoteRpsRequest inValue = new esConsultarSituacaoLoteRpsRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            esConsultarSituacaoLoteRpsResponse retVal = ((EnfsPortType)(this)).esConsultarSituacaoLoteRps(inValue);
            return retVal.@return;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<esConsultarSituacaoLoteRpsResponse> EnfsPortType.esConsultarSituacaoLoteRpsAsync(esConsultarSituacaoLoteRpsRequest request) {
            return base.Channel.esConsultarSituacaoLoteRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<esConsultarSituacaoLoteRpsResponse> esConsultarSituacaoLoteRpsAsync(string nrVersaoXml, string xml) {
            esConsultarSituacaoLoteRpsRequest inValue = new esConsultarSituacaoLoteRpsRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            return ((EnfsPortType)(this)).esConsultarSituacaoLoteRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        esStatusWebServicesResponse1 EnfsPortType.esStatusWebServices(esStatusWebServicesRequest request) {
            return base.Channel.esStatusWebServices(request);
        }
        
        public esStatusWebServicesResponse esStatusWebServices(object esStatusWebServices1) {
            esStatusWebServicesRequest inValue = new esStatusWebServicesRequest();
            inValue.esStatusWebServices = esStatusWebServices1;
            esStatusWebServicesResponse1 retVal = ((EnfsPortType)(this)).esStatusWebServices(inValue);
            return retVal.esStatusWebServicesResponse;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<esStatusWebServicesResponse1> EnfsPortType.esStatusWebServicesAsync(esStatusWebServicesRequest request) {
            return base.Channel.esStatusWebServicesAsync(request);
        }
        
        public System.Threading.Tasks.Task<esStatusWebServicesResponse1> esStatusWebServicesAsync(object esStatusWebServices) {
            esStatusWebServicesRequest inValue = new esStatusWebServicesRequest();
            inValue.esStatusWebServices = esStatusWebServices;
            return ((EnfsPortType)(this)).esStatusWebServicesAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        esConsultarNfsePorRpsResponse EnfsPortType.esConsultarNfsePorRps(esConsultarNfsePorRpsRequest request)
        {
            return base.Channel.esConsultarNfsePorRps(request);
        }

        public string esConsultarNfsePorRps(string nrVersaoXml, string xml)
        {
            esConsultarNfsePorRpsRequest inValue = new esConsultarNfsePorRpsRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            esConsultarNfsePorRpsResponse retVal = ((EnfsPortType)(this)).esConsultarNfsePorRps(inValue);
            return retVal.@return;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<esConsultarNfsePorRpsResponse> EnfsPortType.esConsultarNfsePorRpsAsync(esConsultarNfsePorRpsRequest request)
        {
            return base.Channel.esConsultarNfsePorRpsAsync(request);
        }

        public System.Threading.Tasks.Task<esConsultarNfsePorRpsResponse> esConsultarNfsePorRpsAsync(string nrVersaoXml, string xml)
        {
            esConsultarNfsePorRpsRequest inValue = new esConsultarNfsePorRpsRequest();
            inValue.nrVersaoXml = nrVersaoXml;
            inValue.xml = xml;
            return ((EnfsPortType)(this)).esConsultarNfsePorRpsAsync(inValue);
        }
    }
}
