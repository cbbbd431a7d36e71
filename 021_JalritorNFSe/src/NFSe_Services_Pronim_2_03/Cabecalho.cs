namespace Jalritor.NFS_e.NFSe_Services_Pronim_2_03
{
    /// <summary>
    /// SOAP header of the provider's service: the layout version of the message.
    /// </summary>
    [System.Xml.Serialization.XmlType(Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd")]
    public partial class Cabecalho
    {
        [System.Xml.Serialization.XmlAttribute]
        public string versao { get; set; }
    }
}
