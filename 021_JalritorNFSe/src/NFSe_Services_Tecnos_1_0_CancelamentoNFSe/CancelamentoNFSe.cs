using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.Threading.Tasks;

namespace Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough, EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
    [MessageContract(IsWrapped = false)]
    public class mCancelamentoNFSeRequest
    {

        [MessageBodyMember(Name = "mCancelamentoNFSe", Namespace = "http://tempuri.org/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequestBody Body;

        public mCancelamentoNFSeRequest()
        {
        }

        public mCancelamentoNFSeRequest(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough, EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
    [DataContract(Namespace = "http://tempuri.org/")]
    public class mCancelamentoNFSeRequestBody
    {
        [DataMember(EmitDefaultValue = false, Order = 0)]
        public string remessa;

        [DataMember(EmitDefaultValue = false, Order = 1)]
        public string cabecalho;

        public mCancelamentoNFSeRequestBody()
        {
        }

        public mCancelamentoNFSeRequestBody(string remessa, string cabecalho)
        {
            this.remessa = remessa;
            this.cabecalho = cabecalho;
        }
    }

    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough, EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
    [MessageContract(IsWrapped = false)]
    public class mCancelamentoNFSeResponse
    {

        [MessageBodyMember(Name = "mCancelamentoNFSeResponse", Namespace = "http://tempuri.org/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeResponseBody Body;

        public mCancelamentoNFSeResponse()
        {
        }

        public mCancelamentoNFSeResponse(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough, EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
    [DataContract(Namespace = "http://tempuri.org/")]
    public class mCancelamentoNFSeResponseBody
    {
        [DataMember(EmitDefaultValue = false, Order = 0)]
        public string mCancelamentoNFSeResult;

        public mCancelamentoNFSeResponseBody()
        {
        }

        public mCancelamentoNFSeResponseBody(string mCancelamentoNFSeResult)
        {
            this.mCancelamentoNFSeResult = mCancelamentoNFSeResult;
        }
    }

    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough]
    public class CancelamentoNFSeSoapClient : ClientBase<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.CancelamentoNFSeSoap>, Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.CancelamentoNFSeSoap
    {

        public CancelamentoNFSeSoapClient()
        {
        }

        public CancelamentoNFSeSoapClient(string endpointConfigurationName) :
            base(endpointConfigurationName)
        {
        }

        public CancelamentoNFSeSoapClient(string endpointConfigurationName, string remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        public CancelamentoNFSeSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        public CancelamentoNFSeSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
            base(binding, remoteAddress)
        {
        }

        [EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
        Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeResponse Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.CancelamentoNFSeSoap.mCancelamentoNFSe(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequest request)
        {
            return base.Channel.mCancelamentoNFSe(request);
        }

        public string mCancelamentoNFSe(string remessa, string cabecalho)
        {
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequest inValue = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequestBody();
            inValue.Body.remessa = remessa;
            inValue.Body.cabecalho = cabecalho;
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeResponse retVal = ((Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.CancelamentoNFSeSoap)(this)).mCancelamentoNFSe(inValue);
            return retVal.Body.mCancelamentoNFSeResult;
        }

        [EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeResponse> Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.CancelamentoNFSeSoap.mCancelamentoNFSeAsync(Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequest request)
        {
            return base.Channel.mCancelamentoNFSeAsync(request);
        }

        public System.Threading.Tasks.Task<Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeResponse> mCancelamentoNFSeAsync(string remessa, string cabecalho)
        {
            Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequest inValue = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequest();
            inValue.Body = new Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.mCancelamentoNFSeRequestBody();
            inValue.Body.remessa = remessa;
            inValue.Body.cabecalho = cabecalho;
            return ((Jalritor.NFS_e.NFSe_Services_Tecnos_1_0_CancelamentoNFSe.CancelamentoNFSeSoap)(this)).mCancelamentoNFSeAsync(inValue);
        }
    }
}
