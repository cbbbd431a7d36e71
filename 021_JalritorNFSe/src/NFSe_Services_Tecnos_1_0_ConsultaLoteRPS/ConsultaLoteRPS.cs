using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.Threading.Tasks;

namespace Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough, EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(IsWrapped = false)]
    public class mConsultaLoteRPSRequest
    {

        [MessageBodyMember(Name = "mConsultaLoteRPS", Namespace = "http://tempuri.org/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequestBody Body;

        public mConsultaLoteRPSRequest()
        {
        }

        public mConsultaLoteRPSRequest(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough, EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
    [DataContract(Namespace = "http://tempuri.org/")]
    public class mConsultaLoteRPSRequestBody
    {
        [DataMember(EmitDefaultValue = false, Order = 0)]
        public string remessa;

        [DataMember(EmitDefaultValue = false, Order = 1)]
        public string cabecalho;

        public mConsultaLoteRPSRequestBody()
        {
        }

        public mConsultaLoteRPSRequestBody(string remessa, string cabecalho)
        {
            this.remessa = remessa;
            this.cabecalho = cabecalho;
        }
    }

    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough, EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(IsWrapped = false)]
    public class mConsultaLoteRPSResponse
    {

        [MessageBodyMember(Name = "mConsultaLoteRPSResponse", Namespace = "http://tempuri.org/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSResponseBody Body;

        public mConsultaLoteRPSResponse()
        {
        }

        public mConsultaLoteRPSResponse(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough, EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
    [DataContract(Namespace = "http://tempuri.org/")]
    public class mConsultaLoteRPSResponseBody
    {
        [DataMember(EmitDefaultValue = false, Order = 0)]
        public string mConsultaLoteRPSResult;

        public mConsultaLoteRPSResponseBody()
        {
        }

        public mConsultaLoteRPSResponseBody(string mConsultaLoteRPSResult)
        {
            this.mConsultaLoteRPSResult = mConsultaLoteRPSResult;
        }
    }

    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough]
    public class ConsultaLoteRPSSoapClient : ClientBase<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.ConsultaLoteRPSSoap>, Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.ConsultaLoteRPSSoap
    {

        public ConsultaLoteRPSSoapClient()
        {
        }

        public ConsultaLoteRPSSoapClient(string endpointConfigurationName) :
            base(endpointConfigurationName)
        {
        }

        public ConsultaLoteRPSSoapClient(string endpointConfigurationName, string remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        public ConsultaLoteRPSSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        public ConsultaLoteRPSSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
            base(binding, remoteAddress)
        {
        }

        [EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSResponse Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.ConsultaLoteRPSSoap.mConsultaLoteRPS(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequest request)
        {
            return base.Channel.mConsultaLoteRPS(request);
        }

        public string mConsultaLoteRPS(string remessa, string cabecalho)
        {
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequest inValue = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequestBody();
            inValue.Body.remessa = remessa;
            inValue.Body.cabecalho = cabecalho;
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.ConsultaLoteRPSSoap)(this)).mConsultaLoteRPS(inValue);
            return retVal.Body.mConsultaLoteRPSResult;
        }

        [EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSResponse> Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.ConsultaLoteRPSSoap.mConsultaLoteRPSAsync(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequest request)
        {
            return base.Channel.mConsultaLoteRPSAsync(request);
        }

        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSResponse> mConsultaLoteRPSAsync(string remessa, string cabecalho)
        {
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequest inValue = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.mConsultaLoteRPSRequestBody();
            inValue.Body.remessa = remessa;
            inValue.Body.cabecalho = cabecalho;
            return ((Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.ConsultaLoteRPSSoap)(this)).mConsultaLoteRPSAsync(inValue);
        }
    }
}
