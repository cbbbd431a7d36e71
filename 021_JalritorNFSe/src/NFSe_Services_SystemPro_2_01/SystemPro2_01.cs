using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.Serialization;
using System.ServiceModel;


namespace Jalritor.NFS_e.NFSe_Services_SystemPro_2_01
{


    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class CancelarNfseRequest
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Name = "CancelarNfse", Namespace = "http://NFSe.wsservices.systempro.com.br/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.CancelarNfseRequestBody Body;

        public CancelarNfseRequest()
        {
        }

        public CancelarNfseRequest(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.CancelarNfseRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class CancelarNfseRequestBody
    {

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string nfseCabecMsg;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 1)]
        public string nfseDadosMsg;

        public CancelarNfseRequestBody()
        {
        }

        public CancelarNfseRequestBody(string nfseCabecMsg, string nfseDadosMsg)
        {
            this.nfseCabecMsg = nfseCabecMsg;
            this.nfseDadosMsg = nfseDadosMsg;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class CancelarNfseResponse
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Name = "CancelarNfseResponse", Namespace = "http://NFSe.wsservices.systempro.com.br/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.CancelarNfseResponseBody Body;

        public CancelarNfseResponse()
        {
        }

        public CancelarNfseResponse(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.CancelarNfseResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class CancelarNfseResponseBody
    {

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string @return;

        public CancelarNfseResponseBody()
        {
        }

        public CancelarNfseResponseBody(string @return)
        {
            this.@return = @return;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class SubstituirNfseRequest
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Name = "SubstituirNfse", Namespace = "http://NFSe.wsservices.systempro.com.br/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.SubstituirNfseRequestBody Body;

        public SubstituirNfseRequest()
        {
        }

        public SubstituirNfseRequest(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.SubstituirNfseRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class SubstituirNfseRequestBody
    {

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string nfseCabecMsg;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 1)]
        public string nfseDadosMsg;

        public SubstituirNfseRequestBody()
        {
        }

        public SubstituirNfseRequestBody(string nfseCabecMsg, string nfseDadosMsg)
        {
            this.nfseCabecMsg = nfseCabecMsg;
            this.nfseDadosMsg = nfseDadosMsg;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class SubstituirNfseResponse
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Name = "SubstituirNfseResponse", Namespace = "http://NFSe.wsservices.systempro.com.br/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.SubstituirNfseResponseBody Body;

        public SubstituirNfseResponse()
        {
        }

        public SubstituirNfseResponse(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.SubstituirNfseResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class SubstituirNfseResponseBody
    {

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string @return;

        public SubstituirNfseResponseBody()
        {
        }

        public SubstituirNfseResponseBody(string @return)
        {
            this.@return = @return;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class ConsultarNfseFaixaRequest
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Name = "ConsultarNfseFaixa", Namespace = "http://NFSe.wsservices.systempro.com.br/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.ConsultarNfseFaixaRequestBody Body;

        public ConsultarNfseFaixaRequest()
        {
        }

        public ConsultarNfseFaixaRequest(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.ConsultarNfseFaixaRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class ConsultarNfseFaixaRequestBody
    {

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string nfseCabecMsg;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 1)]
        public string nfseDadosMsg;

        public ConsultarNfseFaixaRequestBody()
        {
        }

        public ConsultarNfseFaixaRequestBody(string nfseCabecMsg, string nfseDadosMsg)
        {
            this.nfseCabecMsg = nfseCabecMsg;
            this.nfseDadosMsg = nfseDadosMsg;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class ConsultarNfseFaixaResponse
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Name = "ConsultarNfseFaixaResponse", Namespace = "http://NFSe.wsservices.systempro.com.br/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.ConsultarNfseFaixaResponseBody Body;

        public ConsultarNfseFaixaResponse()
        {
        }

        public ConsultarNfseFaixaResponse(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.ConsultarNfseFaixaResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class ConsultarNfseFaixaResponseBody
    {

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string @return;

        public ConsultarNfseFaixaResponseBody()
        {
        }

        public ConsultarNfseFaixaResponseBody(string @return)
        {
            this.@return = @return;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class EnviarLoteRpsSincronoRequest
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Name = "EnviarLoteRpsSincrono", Namespace = "http://NFSe.wsservices.systempro.com.br/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.EnviarLoteRpsSincronoRequestBody Body;

        public EnviarLoteRpsSincronoRequest()
        {
        }

        public EnviarLoteRpsSincronoRequest(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.EnviarLoteRpsSincronoRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class EnviarLoteRpsSincronoRequestBody
    {

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string nfseCabecMsg;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 1)]
        public string nfseDadosMsg;

        public EnviarLoteRpsSincronoRequestBody()
        {
        }

        public EnviarLoteRpsSincronoRequestBody(string nfseCabecMsg, string nfseDadosMsg)
        {
            this.nfseCabecMsg = nfseCabecMsg;
            this.nfseDadosMsg = nfseDadosMsg;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class EnviarLoteRpsSincronoResponse
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Name = "EnviarLoteRpsSincronoResponse", Namespace = "http://NFSe.wsservices.systempro.com.br/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.EnviarLoteRpsSincronoResponseBody Body;

        public EnviarLoteRpsSincronoResponse()
        {
        }

        public EnviarLoteRpsSincronoResponse(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.EnviarLoteRpsSincronoResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class EnviarLoteRpsSincronoResponseBody
    {

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string @return;

        public EnviarLoteRpsSincronoResponseBody()
        {
        }

        public EnviarLoteRpsSincronoResponseBody(string @return)
        {
            this.@return = @return;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class GerarNfseRequest
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Name = "GerarNfse", Namespace = "http://NFSe.wsservices.systempro.com.br/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.GerarNfseRequestBody Body;

        public GerarNfseRequest()
        {
        }

        public GerarNfseRequest(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.GerarNfseRequestBody Body)
        {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class GerarNfseRequestBody
    {

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string nfseCabecMsg;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 1)]
        public string nfseDadosMsg;

        public GerarNfseRequestBody()
        {
        }

        public GerarNfseRequestBody(string nfseCabecMsg, string nfseDadosMsg)
        {
            this.nfseCabecMsg = nfseCabecMsg;
            this.nfseDadosMsg = nfseDadosMsg;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class GerarNfseResponse
    {

        [System.ServiceModel.MessageBodyMemberAttribute(Name = "GerarNfseResponse", Namespace = "http://NFSe.wsservices.systempro.com.br/", Order = 0)]
        public Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.GerarNfseResponseBody Body;

        public GerarNfseResponse()
        {
        }

        public GerarNfseResponse(Jalritor.NFS_e.NFSe_Services_SystemPro_2_01.GerarNfseResponseBody Body)
        {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class GerarNfseResponseBody
    {

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string @return;

        public GerarNfseResponseBody()
        {
        }

        public GerarNfseResponseBody(string @return)
        {
            this.@return = @return;
        }
    }
}
