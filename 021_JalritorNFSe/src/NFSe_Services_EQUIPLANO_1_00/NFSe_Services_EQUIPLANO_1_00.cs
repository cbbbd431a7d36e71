namespace Jalritor.NFS_e.NFSe_Services_EQUIPLANO_1_00
{
    #pragma warning disable
    using System.ServiceModel;
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="esRecepcionarLoteRps", WrapperNamespace="http://services.enfsws.es", IsWrapped=true)]
    public class esRecepcionarLoteRpsRequest
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string nrVersaoXml;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string xml;

        public esRecepcionarLoteRpsRequest()
        {
        }
        
        public esRecepcionarLoteRpsRequest(string nrVersaoXml, string xml)
        {
            this.nrVersaoXml = nrVersaoXml;
            this.xml = xml;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="esRecepcionarLoteRpsResponse", WrapperNamespace="http://services.enfsws.es", IsWrapped=true)]
    public class esRecepcionarLoteRpsResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://services.enfsws.es", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string @return;
        
        public esRecepcionarLoteRpsResponse()
        {
        }
        
        public esRecepcionarLoteRpsResponse(string @return)
        {
            this.@return = @return;
        }
    }
}
