using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Evvavex.Serialization.Xml
{
    /// <summary>
    /// Objects of the XML schema classes to XmlDocument and back, with XmlSerializer.
    /// </summary>
    public static class XmlHelper
    {
        /// <summary>
        /// The object as an XmlDocument with a UTF-8 declaration (ChildNodes[0]) before the root
        /// element. Without namespaces given, the xsi and xsd declarations are left out and the root's
        /// own namespace is written as the default one.
        /// </summary>
        public static XmlDocument Serialize<T>(this T objeto, XmlSerializerNamespaces namespaces = null)
        {
            var tipo = objeto == null ? typeof(T) : objeto.GetType();
            if (namespaces == null)
            {
                // The root's own namespace is the default one, so its elements carry no prefix.
                var raiz = (XmlRootAttribute)System.Attribute.GetCustomAttribute(tipo, typeof(XmlRootAttribute));
                namespaces = new XmlSerializerNamespaces();
                namespaces.Add(string.Empty, raiz?.Namespace ?? string.Empty);
            }

            var serializer = new XmlSerializer(tipo);
            using (var stream = new MemoryStream())
            {
                using (var writer = XmlWriter.Create(stream, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
                    serializer.Serialize(writer, objeto, namespaces);

                stream.Position = 0;
                var xmlDocument = new XmlDocument();
                xmlDocument.Load(stream);
                return xmlDocument;
            }
        }

        public static T Deserialize<T>(string xml)
        {
            var serializer = new XmlSerializer(typeof(T));
            using (var reader = new StringReader(xml))
                return (T)serializer.Deserialize(reader);
        }

        public static T Deserialize<T>(this XmlNode xml)
        {
            var serializer = new XmlSerializer(typeof(T));
            using (var reader = new XmlNodeReader(xml))
                return (T)serializer.Deserialize(reader);
        }
    }
}
