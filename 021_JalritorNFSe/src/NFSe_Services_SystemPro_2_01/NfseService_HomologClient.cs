using System.CodeDom.Compiler;
using System.Diagnostics;
using System.ServiceModel;
using System.Threading.Tasks;

namespace Jalritor.NFS_e.NFSe_Services_SystemPro_2_01
{

    [DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class NfseService_HomologClient : System.ServiceModel.ClientBase<NfseService_Homolog>, NfseService_Homolog
    {

        public NfseService_HomologClient()
        {
        }

        public NfseService_HomologClient(string endpointConfigurationName) :
                base(endpointConfigurationName)
        {
        }

        public NfseService_HomologClient(string endpointConfigurationName, string remoteAddress) :
                base(endpointConfigurationName, remoteAddress)
        {
        }

        public NfseService_HomologClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) :
                base(endpointConfigurationName, remoteAddress)
        {
        }

        public NfseService_HomologClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
                base(binding, remoteAddress)
        {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CancelarNfseResponse NfseService_Homolog.CancelarNfse(CancelarNfseRequest request)
        {
            return base.Channel.CancelarNfse(request);
        }

        public string CancelarNfse(string nfseCabecMsg, string nfseDadosMsg)
        {
            CancelarNfseRequest inValue = new CancelarNfseRequest();
            inValue.Body = new CancelarNfseRequestBody();
            inValue.Body.nfseCabecMsg = nfseCabecMsg;
            inValue.Body.nfseDadosMsg = nfseDadosMsg;
            CancelarNfseResponse retVal = ((NfseService_Homolog)(this)).CancelarNfse(inValue);
            return retVal.Body.@return;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CancelarNfseResponse> NfseService_Homolog.CancelarNfseAsync(CancelarNfseRequest request)
        {
            return base.Channel.CancelarNfseAsync(request);
        }

        public System.Threading.Tasks.Task<CancelarNfseResponse> CancelarNfseAsync(string nfseCabecMsg, string nfseDadosMsg)
        {
            CancelarNfseRequest inValue = new CancelarNfseRequest();
            inValue.Body = new CancelarNfseRequestBody();
            inValue.Body.nfseCabecMsg = nfseCabecMsg;
            inValue.Body.nfseDadosMsg = nfseDadosMsg;
            return ((NfseService_Homolog)(this)).CancelarNfseAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SubstituirNfseResponse NfseService_Homolog.SubstituirNfse(SubstituirNfseRequest request)
        {
            return base.Channel.SubstituirNfse(request);
        }

        public string SubstituirNfse(string nfseCabecMsg, string nfseDadosMsg)
        {
            SubstituirNfseRequest inValue = new SubstituirNfseRequest();
            inValue.Body = new SubstituirNfseRequestBody();
            inValue.Body.nfseCabecMsg = nfseCabecMsg;
            inValue.Body.nfseDadosMsg = nfseDadosMsg;
            SubstituirNfseResponse retVal = ((NfseService_Homolog)(this)).SubstituirNfse(inValue);
            return retVal.Body.@return;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<SubstituirNfseResponse> NfseService_Homolog.SubstituirNfseAsync(SubstituirNfseRequest request)
        {
            return base.Channel.SubstituirNfseAsync(request);
        }

        public System.Threading.Tasks.Task<SubstituirNfseResponse> SubstituirNfseAsync(string nfseCabecMsg, string nfseDadosMsg)
        {
            SubstituirNfseRequest inValue = new SubstituirNfseRequest();
            inValue.Body = new SubstituirNfseRequestBody();
            inValue.Body.nfseCabecMsg = nfseCabecMsg;
            inValue.Body.nfseDadosMsg = nfseDadosMsg;
            return ((NfseService_Homolog)(this)).SubstituirNfseAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ConsultarNfseFaixaResponse NfseService_Homolog.ConsultarNfseFaixa(ConsultarNfseFaixaRequest request)
        {
            return base.Channel.ConsultarNfseFaixa(request);
        }

        public string ConsultarNfseFaixa(string nfseCabecMsg, string nfseDadosMsg)
        {
            ConsultarNfseFaixaRequest inValue = new ConsultarNfseFaixaRequest();
            inValue.Body = new ConsultarNfseFaixaRequestBody();
            inValue.Body.nfseCabecMsg = nfseCabecMsg;
            inValue.Body.nfseDadosMsg = nfseDadosMsg;
            ConsultarNfseFaixaResponse retVal = ((NfseService_Homolog)(this)).ConsultarNfseFaixa(inValue);
            return retVal.Body.@return;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ConsultarNfseFaixaResponse> NfseService_Homolog.ConsultarNfseFaixaAsync(ConsultarNfseFaixaRequest request)
        {
            return base.Channel.ConsultarNfseFaixaAsync(request);
        }

        public System.Threading.Tasks.Task<ConsultarNfseFaixaResponse> ConsultarNfseFaixaAsync(string nfseCabecMsg, string nfseDadosMsg)
        {
            ConsultarNfseFaixaRequest inValue = new ConsultarNfseFaixaRequest();
            inValue.Body = new ConsultarNfseFaixaRequestBody();
            inValue.Body.nfseCabecMsg = nfseCabecMsg;
            inValue.Body.nfseDadosMsg = nfseDadosMsg;
            return ((NfseService_Homolog)(this)).ConsultarNfseFaixaAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        EnviarLoteRpsSincronoResponse NfseService_Homolog.EnviarLoteRpsSincrono(EnviarLoteRpsSincronoRequest request)
        {
            return base.Channel.EnviarLoteRpsSincrono(request);
        }

        public string EnviarLoteRpsSincrono(string nfseCabecMsg, string nfseDadosMsg)
        {
            EnviarLoteRpsSincronoRequest inValue = new EnviarLoteRpsSincronoRequest();
            inValue.Body = new EnviarLoteRpsSincronoRequestBody();
            inValue.Body.nfseCabecMsg = nfseCabecMsg;
            inValue.Body.nfseDadosMsg = nfseDadosMsg;
            EnviarLoteRpsSincronoResponse retVal = ((NfseService_Homolog)(this)).EnviarLoteRpsSincrono(inValue);
            return retVal.Body.@return;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<EnviarLoteRpsSincronoResponse> NfseService_Homolog.EnviarLoteRpsSincronoAsync(EnviarLoteRpsSincronoRequest request)
        {
            return base.Channel.EnviarLoteRpsSincronoAsync(request);
        }

        public System.Threading.Tasks.Task<EnviarLoteRpsSincronoResponse> EnviarLoteRpsSincronoAsync(string nfseCabecMsg, string nfseDadosMsg)
        {
            EnviarLoteRpsSincronoRequest inValue = new EnviarLoteRpsSincronoRequest();
            inValue.Body = new EnviarLoteRpsSincronoRequestBody();
            inValue.Body.nfseCabecMsg = nfseCabecMsg;
            inValue.Body.nfseDadosMsg = nfseDadosMsg;
            return ((NfseService_Homolog)(this)).EnviarLoteRpsSincronoAsync(inValue);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GerarNfseResponse NfseService_Homolog.GerarNfse(GerarNfseRequest request)
        {
            return base.Channel.GerarNfse(request);
        }

        public string GerarNfse(string nfseCabecMsg, string nfseDadosMsg)
        {
            GerarNfseRequest inValue = new GerarNfseRequest();
            inValue.Body = new GerarNfseRequestBody();
            inValue.Body.nfseCabecMsg = nfseCabecMsg;
            inValue.Body.nfseDadosMsg = nfseDadosMsg;
            GerarNfseResponse retVal = ((NfseService_Homolog)(this)).GerarNfse(inValue);
            return retVal.Body.@return;
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GerarNfseResponse> NfseService_Homolog.GerarNfseAsync(GerarNfseRequest request)
        {
            return base.Channel.GerarNfseAsync(request);
        }

        public System.Threading.Tasks.Task<GerarNfseResponse> GerarNfseAsync(string nfseCabecMsg, string nfseDadosMsg)
        {
            GerarNfseRequest inValue = new GerarNfseRequest();
            inValue.Body = new GerarNfseRequestBody();
            inValue.Body.nfseCabecMsg = nfseCabecMsg;
            inValue.Body.nfseDadosMsg = nfseDadosMsg;
            return ((NfseService_Homolog)(this)).GerarNfseAsync(inValue);
        }
    }
}
