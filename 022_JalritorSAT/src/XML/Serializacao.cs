/*
 * Serializes any object into an XmlDocument through an in-memory stream, declaring the given URI,
 * or the default one in the signature, as the default namespace with an empty prefix.
 */
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.SAT.XML
{
    public class Serializacao
    {
        public static XmlDocument Serializar<T>(T env, string uri = "http://www.fazenda.sp.gov.br/sat")
        {
            XmlSerializer x = new XmlSerializer(typeof(T));
            Stream mStream = new MemoryStream();
            StreamWriter mWriter = new StreamWriter(mStream, System.Text.Encoding.UTF8);
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add("", uri);
            x.Serialize(mStream, env, ns);
            // The stream is rewound so that Load reads the serialized bytes from the start;
            // without this, Load would find no content.
            mStream.Position = 0;
            XmlDocument doc = new XmlDocument();
            doc.Load(mStream);
            mStream.Close();
            return doc;

        }
    }
}
