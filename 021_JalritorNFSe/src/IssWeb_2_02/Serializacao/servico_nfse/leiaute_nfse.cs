// ABRASF NFS-e layout classes (xsd.exe style) with the members this provider's code uses.
using System;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssWeb_2_02.Serializacao.servico_nfse
{
    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class tcCancelamentoNfse
    {
    }

}
