using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.MDF_e.UtilMDFe
{
    /// <summary>
    /// Classe de serializacao de dados da nfe.
    /// </summary>
    public class Serializacao
    {

        public static XmlDocument Serializar<T>(T envNFe, string uri = "http://www.portalfiscal.inf.br/mdfe")
        {
            XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
            Stream s = new MemoryStream();

            StreamWriter utf8Writer = new StreamWriter(s, Encoding.UTF8);
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            // Passing this set replaces the default xsi and xsd declarations. It also maps the
            // empty prefix to uri, so the root carries it as the default namespace.
            ns.Add("", uri);

            xmlSerializer.Serialize(s, envNFe, ns);
            // The rewind is needed because Load reads from the current position.
            s.Position = 0;

            var xmlDoc = new XmlDocument();
            xmlDoc.Load(s);
            s.Close();


            return xmlDoc;
        }

        /// <summary>
        /// Converte um objeto em uma string xml (generics).
        /// </summary>
        /// <typeparam name="T">Tipo do objeto que será serializado</typeparam>
        /// <param name="dados">Objeto a ser serializado</param>
        /// <returns>Xml das informações</returns>
        public static string ClasseParaXML<T>(T dados)
        {
            // Failures are not thrown. The returned text then starts with "Erro:" followed by the
            // exception message, so callers must check for it.
            try
            {
                XmlSerializer s = new XmlSerializer(typeof(T));
                StringWriter w = new StringWriter();
                s.Serialize(w, dados);
                string buffer = w.ToString();
                w.Close();

                return buffer;
            }
            catch (Exception ex)
            {
                return "Erro: ao converter de classe para XML" + ex.Message.ToString();
            }
        }

        /// <summary>
        /// Converte uma string xml em uma classet (generics).
        /// </summary>
        /// <typeparam name="T">Tipo da classe que será convertida</typeparam>
        /// <param name="xml">string em xml</param>
        /// <returns>Objeto da classe utilizada</returns>
        public static T XMLParaClasse<T>(string xml)
        {
            try
            {
                TextReader textReader = new StringReader(xml);
                XmlSerializer deserializer = new XmlSerializer(typeof(T));
                T result = (T)deserializer.Deserialize(textReader);
                textReader.Close();

                return result;
            }
            catch (Exception)
            {
                // Any failure, including malformed XML, yields default(T), which is null for
                // reference types.
                return default(T);
            }
        }
    }
}
