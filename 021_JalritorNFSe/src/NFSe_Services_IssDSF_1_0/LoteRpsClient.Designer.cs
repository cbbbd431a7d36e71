#pragma warning disable 1591

namespace Jalritor.NFS_e.NFSe_Services_IssDSF_1_0 {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class LoteRpsClient : System.ServiceModel.ClientBase<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps>, Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps {
        
        public LoteRpsClient() {
        }
        
        public LoteRpsClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public LoteRpsClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public LoteRpsClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public LoteRpsClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarSequencialRpsResponse Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.consultarSequencialRps(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarSequencialRpsRequest request) {
            return base.Channel.consultarSequencialRps(request);
        }
        
        public string consultarSequencialRps(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarSequencialRpsRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarSequencialRpsRequest();
            inValue.mensagemXml = mensagemXml;
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarSequencialRpsResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).consultarSequencialRps(inValue);
            return retVal.consultarSequencialRpsReturn;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarSequencialRpsResponse> Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.consultarSequencialRpsAsync(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarSequencialRpsRequest request) {
            return base.Channel.consultarSequencialRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarSequencialRpsResponse> consultarSequencialRpsAsync(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarSequencialRpsRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarSequencialRpsRequest();
            inValue.mensagemXml = mensagemXml;
            return ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).consultarSequencialRpsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarSincronoResponse Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.enviarSincrono(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarSincronoRequest request) {
            return base.Channel.enviarSincrono(request);
        }
        
        public string enviarSincrono(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarSincronoRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarSincronoRequest();
            inValue.mensagemXml = mensagemXml;
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarSincronoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).enviarSincrono(inValue);
            return retVal.enviarSincronoReturn;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarSincronoResponse> Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.enviarSincronoAsync(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarSincronoRequest request) {
            return base.Channel.enviarSincronoAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarSincronoResponse> enviarSincronoAsync(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarSincronoRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarSincronoRequest();
            inValue.mensagemXml = mensagemXml;
            return ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).enviarSincronoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarResponse Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.enviar(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarRequest request) {
            return base.Channel.enviar(request);
        }
        
        public string enviar(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarRequest();
            inValue.mensagemXml = mensagemXml;
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).enviar(inValue);
            return retVal.enviarReturn;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarResponse> Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.enviarAsync(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarRequest request) {
            return base.Channel.enviarAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarResponse> enviarAsync(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.enviarRequest();
            inValue.mensagemXml = mensagemXml;
            return ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).enviarAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarLoteResponse Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.consultarLote(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarLoteRequest request) {
            return base.Channel.consultarLote(request);
        }
        
        public string consultarLote(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarLoteRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarLoteRequest();
            inValue.mensagemXml = mensagemXml;
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarLoteResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).consultarLote(inValue);
            return retVal.consultarLoteReturn;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarLoteResponse> Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.consultarLoteAsync(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarLoteRequest request) {
            return base.Channel.consultarLoteAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarLoteResponse> consultarLoteAsync(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarLoteRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarLoteRequest();
            inValue.mensagemXml = mensagemXml;
            return ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).consultarLoteAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNotaResponse Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.consultarNota(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNotaRequest request) {
            return base.Channel.consultarNota(request);
        }
        
        public string consultarNota(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNotaRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNotaRequest();
            inValue.mensagemXml = mensagemXml;
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNotaResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).consultarNota(inValue);
            return retVal.consultarNotaReturn;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNotaResponse> Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.consultarNotaAsync(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNotaRequest request) {
            return base.Channel.consultarNotaAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNotaResponse> consultarNotaAsync(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNotaRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNotaRequest();
            inValue.mensagemXml = mensagemXml;
            return ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).consultarNotaAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.cancelarResponse Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.cancelar(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.cancelarRequest request) {
            return base.Channel.cancelar(request);
        }
        
        public string cancelar(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.cancelarRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.cancelarRequest();
            inValue.mensagemXml = mensagemXml;
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.cancelarResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).cancelar(inValue);
            return retVal.cancelarReturn;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.cancelarResponse> Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.cancelarAsync(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.cancelarRequest request) {
            return base.Channel.cancelarAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.cancelarResponse> cancelarAsync(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.cancelarRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.cancelarRequest();
            inValue.mensagemXml = mensagemXml;
            return ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).cancelarAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNFSeRpsResponse Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.consultarNFSeRps(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNFSeRpsRequest request) {
            return base.Channel.consultarNFSeRps(request);
        }
        
        public string consultarNFSeRps(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNFSeRpsRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNFSeRpsRequest();
            inValue.mensagemXml = mensagemXml;
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNFSeRpsResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).consultarNFSeRps(inValue);
            return retVal.consultarNFSeRpsReturn;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNFSeRpsResponse> Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps.consultarNFSeRpsAsync(Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNFSeRpsRequest request) {
            return base.Channel.consultarNFSeRpsAsync(request);
        }
        
        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNFSeRpsResponse> consultarNFSeRpsAsync(string mensagemXml) {
            Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNFSeRpsRequest inValue = new Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.consultarNFSeRpsRequest();
            inValue.mensagemXml = mensagemXml;
            return ((Jalritor.NFS_e.NFSe_Services_IssDSF_1_0.LoteRps)(this)).consultarNFSeRpsAsync(inValue);
        }
    }
}
#pragma warning restore 1591
