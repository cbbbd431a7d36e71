using Evvavex.Serialization.Xml;
using System.Xml;

namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.UtilSefaz
{
    /// <summary>
    /// Serializes with the given namespace as the default, unprefixed namespace, so elements come
    /// out in the NF-e portal namespace without a prefix.
    /// </summary>
    internal class SerializacaoHelper
    {
        /// <summary>
        /// Método para serializar um objeto e transformar em XML.
        /// Funciona apenas com objetos tipados.
        /// </summary>
        /// <typeparam name="T">Tipo do objeto que será convertido em XML.</typeparam>
        /// <param name="xml">Objeto que será serializado.</param>
        /// <param name="uri">Uri que será indicado no XML.</param>
        /// <returns>XML que representa o objeto.</returns>
        public static XmlDocument Serializar<T>(T xml, string uri = "http://www.portalfiscal.inf.br/nfe")
        {
            System.Xml.Serialization.XmlSerializerNamespaces ns = new System.Xml.Serialization.XmlSerializerNamespaces();
            // The empty prefix maps the uri as the default namespace, keeping the output free of
            // xsi/xsd prefixes.
            ns.Add("", uri);
            return XmlHelper.Serialize(xml, ns);
        }
    }
}
