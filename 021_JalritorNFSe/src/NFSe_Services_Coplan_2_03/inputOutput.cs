using System.Xml.Serialization;

namespace Jalritor.NFS_e.NFSe_Services_Coplan_2_03
{
    /// <summary>
    /// Body of every operation's request: the ABRASF header and the layout XML as text, in the
    /// namespace the provider's transmission writes them in (trib1).
    /// </summary>
    [XmlType(Namespace = "TributarioGx16New_PRODUCAO_BKP_KEY")]
    public partial class input
    {
        [XmlElement(Order = 0)]
        public string nfseCabecMsg { get; set; }

        [XmlElement(Order = 1)]
        public string nfseDadosMsg { get; set; }
    }

    /// <summary>
    /// Body of every operation's answer: the provider's XML as text.
    /// </summary>
    [XmlType(Namespace = "TributarioGx16New_PRODUCAO_BKP_KEY")]
    public partial class output
    {
        [XmlElement(Order = 0)]
        public string outputXML { get; set; }
    }
}
