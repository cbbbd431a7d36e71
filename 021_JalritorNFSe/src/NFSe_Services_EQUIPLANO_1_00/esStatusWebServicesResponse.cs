// Answer element of the provider's esStatusWebServices operation (svcutil style): the service's status text.
namespace Jalritor.NFS_e.NFSe_Services_EQUIPLANO_1_00
{
    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://services.enfsws.es")]
    public partial class esStatusWebServicesResponse
    {
        [System.Xml.Serialization.XmlElement(IsNullable = true, Order = 0)]
        public string @return;
    }
}
