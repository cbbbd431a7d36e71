// Body of the provider's ConsultarNfsePorRps answer (svcutil style), like its sibling answers' bodies: the XML returned.
namespace Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0
{
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "")]
    public class ConsultarNfsePorRpsResponseBody
    {
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue = false, Order = 0)]
        public string @return;

        public ConsultarNfsePorRpsResponseBody()
        {
        }

        public ConsultarNfsePorRpsResponseBody(string @return)
        {
            this.@return = @return;
        }
    }
}
