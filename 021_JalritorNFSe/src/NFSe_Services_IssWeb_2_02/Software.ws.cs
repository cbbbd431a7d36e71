namespace Jalritor.NFS_e.NFSe_Services_IssWeb_2_02 {
    using System.Xml.Serialization;
    using System.Xml;
    using System.CodeDom.Compiler;
    using System.ServiceModel;
    using System.ComponentModel;
    using System.Diagnostics;

    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [MessageContractAttribute(WrapperName="recepcionarLoteRpsSincrono", WrapperNamespace="http://ws.issweb.fiorilli.com.br/", IsWrapped=true)]
    public class recepcionarLoteRpsSincrono
    {
        
        [MessageBodyMemberAttribute(Namespace="http://www.abrasf.org.br/nfse.xsd", Order=0)]
        [XmlElementAttribute(Namespace="http://www.abrasf.org.br/nfse.xsd")]
        public EnviarLoteRpsSincronoEnvio EnviarLoteRpsSincronoEnvio;
        
        [MessageBodyMemberAttribute(Namespace="http://ws.issweb.fiorilli.com.br/", Order=1)]
        [XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;
        
        [MessageBodyMemberAttribute(Namespace="http://ws.issweb.fiorilli.com.br/", Order=2)]
        [XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;
        
        public recepcionarLoteRpsSincrono() {
        }
        
        public recepcionarLoteRpsSincrono(EnviarLoteRpsSincronoEnvio EnviarLoteRpsSincronoEnvio, string username, string password) {
            this.EnviarLoteRpsSincronoEnvio = EnviarLoteRpsSincronoEnvio;
            this.username = username;
            this.password = password;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [MessageContractAttribute(WrapperName="recepcionarLoteRpsSincronoResponse", WrapperNamespace="http://ws.issweb.fiorilli.com.br/", IsWrapped=true)]
    public class recepcionarLoteRpsSincronoResponse
    {
        
        [MessageBodyMemberAttribute(Namespace="http://www.abrasf.org.br/nfse.xsd", Order=0)]
        [XmlElementAttribute(Namespace="http://www.abrasf.org.br/nfse.xsd")]
        public EnviarLoteRpsSincronoResposta EnviarLoteRpsSincronoResposta;
        
        public recepcionarLoteRpsSincronoResponse() {
        }
        
        public recepcionarLoteRpsSincronoResponse(EnviarLoteRpsSincronoResposta EnviarLoteRpsSincronoResposta) {
            this.EnviarLoteRpsSincronoResposta = EnviarLoteRpsSincronoResposta;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [MessageContractAttribute(WrapperName="consultarNfsePorFaixa", WrapperNamespace="http://ws.issweb.fiorilli.com.br/", IsWrapped=true)]
    public class consultarNfsePorFaixa
    {
        
        [MessageBodyMemberAttribute(Namespace="http://www.abrasf.org.br/nfse.xsd", Order=0)]
        [XmlElementAttribute(Namespace="http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarNfseFaixaEnvio ConsultarNfseFaixaEnvio;
        
        [MessageBodyMemberAttribute(Namespace="http://ws.issweb.fiorilli.com.br/", Order=1)]
        [XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;
        
        [MessageBodyMemberAttribute(Namespace="http://ws.issweb.fiorilli.com.br/", Order=2)]
        [XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;
        
        public consultarNfsePorFaixa() {
        }
        
        public consultarNfsePorFaixa(ConsultarNfseFaixaEnvio ConsultarNfseFaixaEnvio, string username, string password) {
            this.ConsultarNfseFaixaEnvio = ConsultarNfseFaixaEnvio;
            this.username = username;
            this.password = password;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [MessageContractAttribute(WrapperName="consultarNfsePorFaixaResponse", WrapperNamespace="http://ws.issweb.fiorilli.com.br/", IsWrapped=true)]
    public class consultarNfsePorFaixaResponse
    {
        
        [MessageBodyMemberAttribute(Namespace="http://www.abrasf.org.br/nfse.xsd", Order=0)]
        [XmlElementAttribute(Namespace="http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarNfseFaixaResposta ConsultarNfseFaixaResposta;
        
        public consultarNfsePorFaixaResponse() {
        }
        
        public consultarNfsePorFaixaResponse(ConsultarNfseFaixaResposta ConsultarNfseFaixaResposta) {
            this.ConsultarNfseFaixaResposta = ConsultarNfseFaixaResposta;
        }
    }
    
    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class IssWebWSClient : System.ServiceModel.ClientBase<Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS>, Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS
    {
        
        public IssWebWSClient() {
        }
        
        public IssWebWSClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public IssWebWSClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public IssWebWSClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public IssWebWSClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfseServicoTomadoResponse Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS.consultarNfseServicoTomado(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfseServicoTomado request) {
            return base.Channel.consultarNfseServicoTomado(request);
        }
        
        public Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.ConsultarNfseServicoTomadoResposta consultarNfseServicoTomado(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.ConsultarNfseServicoTomadoEnvio ConsultarNfseServicoTomadoEnvio, string username, string password) {
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfseServicoTomado inValue = new Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfseServicoTomado();
            inValue.ConsultarNfseServicoTomadoEnvio = ConsultarNfseServicoTomadoEnvio;
            inValue.username = username;
            inValue.password = password;
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfseServicoTomadoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS)(this)).consultarNfseServicoTomado(inValue);
            return retVal.ConsultarNfseServicoTomadoResposta;
        }
        
        [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfsePorRpsResponse Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS.consultarNfsePorRps(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfsePorRps request) {
            return base.Channel.consultarNfsePorRps(request);
        }
        
        public Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.ConsultarNfseRpsResposta consultarNfsePorRps(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.ConsultarNfseRpsEnvio ConsultarNfseRpsEnvio, string username, string password) {
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfsePorRps inValue = new Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfsePorRps();
            inValue.ConsultarNfseRpsEnvio = ConsultarNfseRpsEnvio;
            inValue.username = username;
            inValue.password = password;
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfsePorRpsResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS)(this)).consultarNfsePorRps(inValue);
            return retVal.ConsultarNfseRpsResposta;
        }
        
        [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.recepcionarLoteRpsResponse Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS.recepcionarLoteRps(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.recepcionarLoteRps request) {
            return base.Channel.recepcionarLoteRps(request);
        }

        public Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.EnviarLoteRpsResposta recepcionarLoteRps(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.EnviarLoteRpsEnvio EnviarLoteRpsEnvio, string username, string password) {
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.recepcionarLoteRps inValue = new Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.recepcionarLoteRps();
            inValue.EnviarLoteRpsEnvio = EnviarLoteRpsEnvio;
            inValue.username = username;
            inValue.password = password;
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.recepcionarLoteRpsResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS)(this)).recepcionarLoteRps(inValue);
            return retVal.EnviarLoteRpsResposta;
        }
        
        [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfseServicoPrestadoResponse Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS.consultarNfseServicoPrestado(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfseServicoPrestado request) {
            return base.Channel.consultarNfseServicoPrestado(request);
        }

        public Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.ConsultarNfseServicoPrestadoResposta consultarNfseServicoPrestado(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.ConsultarNfseServicoPrestadoEnvio ConsultarNfseServicoPrestadoEnvio, string username, string password) {
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfseServicoPrestado inValue = new Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfseServicoPrestado();
            inValue.ConsultarNfseServicoPrestadoEnvio = ConsultarNfseServicoPrestadoEnvio;
            inValue.username = username;
            inValue.password = password;
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfseServicoPrestadoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS)(this)).consultarNfseServicoPrestado(inValue);
            return retVal.ConsultarNfseServicoPrestadoResposta;
        }
        
        [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.gerarNfseResponse Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS.gerarNfse(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.gerarNfse request) {
            return base.Channel.gerarNfse(request);
        }

        public Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.GerarNfseResposta gerarNfse(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.GerarNfseEnvio GerarNfseEnvio, string username, string password) {
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.gerarNfse inValue = new Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.gerarNfse();
            inValue.GerarNfseEnvio = GerarNfseEnvio;
            inValue.username = username;
            inValue.password = password;
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.gerarNfseResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS)(this)).gerarNfse(inValue);
            return retVal.GerarNfseResposta;
        }
        
        [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.cancelarNfseResponse Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS.cancelarNfse(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.cancelarNfse request) {
            return base.Channel.cancelarNfse(request);
        }

        public Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.CancelarNfseResposta cancelarNfse(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.CancelarNfseEnvio CancelarNfseEnvio, string username, string password) {
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.cancelarNfse inValue = new Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.cancelarNfse();
            inValue.CancelarNfseEnvio = CancelarNfseEnvio;
            inValue.username = username;
            inValue.password = password;
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.cancelarNfseResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS)(this)).cancelarNfse(inValue);
            return retVal.CancelarNfseResposta;
        }
        
        [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.substituirNfseResponse Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS.substituirNfse(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.substituirNfse request) {
            return base.Channel.substituirNfse(request);
        }

        public Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.SubstituirNfseResposta substituirNfse(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.SubstituirNfseEnvio SubstituirNfseEnvio, string username, string password) {
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.substituirNfse inValue = new Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.substituirNfse();
            inValue.SubstituirNfseEnvio = SubstituirNfseEnvio;
            inValue.username = username;
            inValue.password = password;
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.substituirNfseResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS)(this)).substituirNfse(inValue);
            return retVal.SubstituirNfseResposta;
        }
        
        [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarLoteRpsResponse Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS.consultarLoteRps(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarLoteRps request) {
            return base.Channel.consultarLoteRps(request);
        }

        public Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.ConsultarLoteRpsResposta consultarLoteRps(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.ConsultarLoteRpsEnvio ConsultarLoteRpsEnvio, string username, string password) {
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarLoteRps inValue = new Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarLoteRps();
            inValue.ConsultarLoteRpsEnvio = ConsultarLoteRpsEnvio;
            inValue.username = username;
            inValue.password = password;
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarLoteRpsResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS)(this)).consultarLoteRps(inValue);
            return retVal.ConsultarLoteRpsResposta;
        }
        
        [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.recepcionarLoteRpsSincronoResponse Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS.recepcionarLoteRpsSincrono(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.recepcionarLoteRpsSincrono request) {
            return base.Channel.recepcionarLoteRpsSincrono(request);
        }

        public Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.EnviarLoteRpsSincronoResposta recepcionarLoteRpsSincrono(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.EnviarLoteRpsSincronoEnvio EnviarLoteRpsSincronoEnvio, string username, string password) {
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.recepcionarLoteRpsSincrono inValue = new Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.recepcionarLoteRpsSincrono();
            inValue.EnviarLoteRpsSincronoEnvio = EnviarLoteRpsSincronoEnvio;
            inValue.username = username;
            inValue.password = password;
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.recepcionarLoteRpsSincronoResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS)(this)).recepcionarLoteRpsSincrono(inValue);
            return retVal.EnviarLoteRpsSincronoResposta;
        }
        
        [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfsePorFaixaResponse Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS.consultarNfsePorFaixa(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfsePorFaixa request) {
            return base.Channel.consultarNfsePorFaixa(request);
        }

        public Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.ConsultarNfseFaixaResposta consultarNfsePorFaixa(Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.ConsultarNfseFaixaEnvio ConsultarNfseFaixaEnvio, string username, string password) {
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfsePorFaixa inValue = new Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfsePorFaixa();
            inValue.ConsultarNfseFaixaEnvio = ConsultarNfseFaixaEnvio;
            inValue.username = username;
            inValue.password = password;
            Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.consultarNfsePorFaixaResponse retVal = ((Jalritor.NFS_e.NFSe_Services_IssWeb_2_02.IssWebWS)(this)).consultarNfsePorFaixa(inValue);
            return retVal.ConsultarNfseFaixaResposta;
        }
    }
}
