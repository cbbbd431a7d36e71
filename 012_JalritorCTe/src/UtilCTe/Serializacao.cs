/*
 * Extension helpers that convert between objects and XML with XmlSerializer. Serializar writes an
 * object into an XmlDocument with the given URI as the default namespace. XMLParaClasse reads an
 * XML string back into T and returns default(T) on any failure.
 */
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.CT_e.UtilCTe
{
    public static class Serializacao
    {
        public static XmlDocument Serializar<T>(this T obj, string uri = ("http://www.portalfiscal.inf.br/cte"))
        {
            //Adicionar Namespaces dos objetos para validação
            XmlSerializer xsSubmit = new XmlSerializer(typeof(T));
            Stream memStream = new MemoryStream();
            StreamWriter xmlTextWriter = new StreamWriter(memStream, Encoding.UTF8);
            XmlSerializerNamespaces namespaces = new XmlSerializerNamespaces();
            // An empty prefix makes the URI the default namespace, so the root gets xmlns=uri with
            // no prefix. Supplying this set also replaces the serializer's default namespace
            // declarations.
            namespaces.Add("", uri);
            xsSubmit.Serialize(memStream, obj, namespaces);

            // Rewound so the document loads from the start of what was just written.
            memStream.Position = 0;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.Load(memStream);

            memStream.Close();

            return xmlDoc;
        }

        public static T XMLParaClasse<T>(string xml)
        {
            try
            {
                TextReader tr = new StringReader(xml);
                XmlSerializer serializer = new XmlSerializer(typeof(T));
                T retorno = (T)serializer.Deserialize(tr);
                tr.Close();

                return retorno;
            }
            catch (System.Exception)
            {
                // Any error, malformed XML included, becomes null for reference types, so callers
                // must check the result.
                return default(T);
            }
        }
    }
}
