using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.ServiceModel;

namespace Jalritor.NFS_e.NFSe_Services_SigCorp_2_04
{


    [MessageContractAttribute(IsWrapped = false)]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [DebuggerStepThroughAttribute()]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class RecepcionarLoteRpsRequest
    {

        [MessageBodyMemberAttribute(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Name = "RecepcionarLoteRps", Order = 0)]
        public RecepcionarLoteRpsRequestBody Body;

        public RecepcionarLoteRpsRequest()
        {
        }

        public RecepcionarLoteRpsRequest(RecepcionarLoteRpsRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [MessageContractAttribute(IsWrapped = false)]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [DebuggerStepThroughAttribute()]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class RecepcionarLoteRpsResponse
    {

        [MessageBodyMemberAttribute(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Name = "RecepcionarLoteRpsResponse", Order = 0)]
        public RecepcionarLoteRpsResponseBody Body;

        public RecepcionarLoteRpsResponse()
        {
        }

        public RecepcionarLoteRpsResponse(RecepcionarLoteRpsResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [MessageContractAttribute(IsWrapped = false)]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [DebuggerStepThroughAttribute()]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class GerarNfseRequest
    {

        [MessageBodyMemberAttribute(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Name = "GerarNfse", Order = 0)]
        public GerarNfseRequestBody Body;

        public GerarNfseRequest()
        {
        }

        public GerarNfseRequest(GerarNfseRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [MessageContractAttribute(IsWrapped = false)]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [DebuggerStepThroughAttribute()]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class GerarNfseResponse
    {

        [MessageBodyMemberAttribute(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Name = "GerarNfseResponse", Order = 0)]
        public GerarNfseResponseBody Body;

        public GerarNfseResponse()
        {
        }

        public GerarNfseResponse(GerarNfseResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [MessageContractAttribute(IsWrapped = false)]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [DebuggerStepThroughAttribute()]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class CancelarNfseRequest
    {

        [MessageBodyMemberAttribute(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Name = "CancelarNfse", Order = 0)]
        public CancelarNfseRequestBody Body;

        public CancelarNfseRequest()
        {
        }

        public CancelarNfseRequest(CancelarNfseRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [MessageContractAttribute(IsWrapped = false)]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [DebuggerStepThroughAttribute()]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class CancelarNfseResponse
    {

        [MessageBodyMemberAttribute(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Name = "CancelarNfseResponse", Order = 0)]
        public CancelarNfseResponseBody Body;

        public CancelarNfseResponse()
        {
        }

        public CancelarNfseResponse(CancelarNfseResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [MessageContractAttribute(IsWrapped = false)]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [DebuggerStepThroughAttribute()]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class ConsultarLoteRpsRequest
    {

        [MessageBodyMemberAttribute(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Name = "ConsultarLoteRps", Order = 0)]
        public ConsultarLoteRpsRequestBody Body;

        public ConsultarLoteRpsRequest()
        {
        }

        public ConsultarLoteRpsRequest(ConsultarLoteRpsRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [MessageContractAttribute(IsWrapped = false)]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [DebuggerStepThroughAttribute()]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class ConsultarLoteRpsResponse
    {

        [MessageBodyMemberAttribute(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Name = "ConsultarLoteRpsResponse", Order = 0)]
        public ConsultarLoteRpsResponseBody Body;

        public ConsultarLoteRpsResponse()
        {
        }

        public ConsultarLoteRpsResponse(ConsultarLoteRpsResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [MessageContractAttribute(IsWrapped = false)]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [DebuggerStepThroughAttribute()]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class ConsultarNfsePorRpsRequest
    {

        [MessageBodyMemberAttribute(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Name = "ConsultarNfsePorRps", Order = 0)]
        public ConsultarNfsePorRpsRequestBody Body;

        public ConsultarNfsePorRpsRequest()
        {
        }

        public ConsultarNfsePorRpsRequest(ConsultarNfsePorRpsRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [MessageContractAttribute(IsWrapped = false)]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [DebuggerStepThroughAttribute()]
    [EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public class ConsultarNfsePorRpsResponse
    {

        [MessageBodyMemberAttribute(Namespace = "https://testechapecoabrasf.meumunicipio.online/ws", Name = "ConsultarNfsePorRpsResponse", Order = 0)]
        public ConsultarNfsePorRpsResponseBody Body;

        public ConsultarNfsePorRpsResponse()
        {
        }

        public ConsultarNfsePorRpsResponse(ConsultarNfsePorRpsResponseBody Body)
        {
            this.Body = Body;
        }
    }
}
