using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e
{
    /// <summary>
    /// The XML signature element (xmldsig) that the providers' layouts declare; the signature itself is
    /// written by signing the serialized document (AssinarNFSe). A signed document read back into a
    /// layout keeps its signature whole here. One type for every provider namespace below this one
    /// that names it without a copy of its own.
    /// </summary>
    [XmlType(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
    public partial class SignatureType
    {
        [XmlAnyElement]
        public XmlElement[] Any { get; set; }

        [XmlAnyAttribute]
        public XmlAttribute[] AnyAttr { get; set; }
    }
}
