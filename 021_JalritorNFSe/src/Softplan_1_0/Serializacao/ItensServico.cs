using System.Collections.Generic;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Softplan_1_0.Serializacao
{
    /// <summary>
    /// The service items of the provider's invoice (xmlProcessamentoNfpse/itensServico).
    /// </summary>
    [XmlType(AnonymousType = true)]
    public partial class ItensServico
    {
        [XmlElement("itemServico")]
        public List<ItemServico> itemServico { get; set; }
    }

    /// <summary>
    /// The XML signature element of the layout; the signature itself is written by signing the
    /// serialized document.
    /// </summary>
    [XmlType(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
    public partial class SignatureType
    {
    }
}
