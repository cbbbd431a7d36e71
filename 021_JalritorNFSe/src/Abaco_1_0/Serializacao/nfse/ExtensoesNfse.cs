using System.Xml;

namespace Jalritor.NFS_e.Abaco_1_0.Serializacao.nfse
{
    /// <summary>
    /// Reading the provider's answers: the first node of a list with a given name, searched in depth
    /// whatever its prefix.
    /// </summary>
    internal static class ExtensoesNfse
    {
        internal static XmlNode FindNode(this XmlNodeList lista, string nomeNode)
        {
            return UtilNfse.XMLHelper.FindNode(lista, nomeNode);
        }
    }
}
