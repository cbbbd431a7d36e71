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
        /// element. Without namespaces given, the xsi and xsd declarations are left out.
        /// </summary>
        public static XmlDocument Serialize<T>(this T objeto, XmlSerializerNamespaces namespaces = null)
        {
            if (namespaces == null)
            {
                namespaces = new XmlSerializerNamespaces();
                namespaces.Add(string.Empty, string.Empty);
            }

            var serializer = new XmlSerializer(objeto == null ? typeof(T) : objeto.GetType());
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
