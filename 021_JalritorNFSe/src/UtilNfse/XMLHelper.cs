/*
 * Loads, searches, validates, saves and deserializes XML for the NFSe code.
 * HttpClientHelper.Enviar chains three of these in order: CarregarXmlMemoria turns response text
 * into an XmlDocument, BuscaTag extracts the element named after the target type, and
 * TryDeserializeXml maps that markup onto the class. Validation adds schema texts to the
 * document's schema set, then reports the first failure as a plain Exception.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.UtilNfse
{
    internal static class XMLHelper
    {
        public class SchemaXSD
        {
            public String NameSpace { get; set; }
            public String Xsd { get; set; }
        }

        /// <summary>
        /// Depth-first search that checks each node before its children. It returns the first node
        /// whose qualified Name equals nodeName, or null for an empty list or no match.
        /// </summary>
        internal static XmlNode FindNode(XmlNodeList list, string nodeName)
        {

            XmlNode node = null;

            if (list.Count > 0)
            {
                foreach (XmlNode item in list)
                {
                    if (item.Name.Equals(nodeName))
                        return item;

                    if (item.HasChildNodes)
                    {
                        node = FindNode(item.ChildNodes, nodeName);

                        if (node != null)
                            break;
                    }
                }
            }

            return node;
        }

        internal static void ValidarXML(XmlDocument xmlDoc, List<SchemaXSD> schemasXSD)
        {
            try
            {
                XmlReader reader;
                //Carrega os schemas(xsd)
                foreach (SchemaXSD itemSchema in schemasXSD)
                {
                    reader = XmlReader.Create(new StringReader(itemSchema.Xsd));
                    // An empty namespace is passed as null, so the schema registers under its own
                    // target namespace.
                    xmlDoc.Schemas.Add((itemSchema.NameSpace == "" ? null : itemSchema.NameSpace), reader);
                }

                //realiza a validação xml com o array de XSD
                xmlDoc.Validate(null);
            }
            catch (XmlSchemaValidationException ex)
            {
                string expresao = string.Empty;

                // When the failing node is known, its local name is shown. Only the message text
                // after the first '-' is kept.
                if (ex.SourceObject != null)
                {
                    XmlNode node = (XmlNode)ex.SourceObject;
                    expresao = node.LocalName;
                }

                string mensagemErro = string.Empty;

                if (expresao == string.Empty)
                    mensagemErro = ex.Message;
                else
                {
                    // The start index is IndexOf("-") + 2, skipping the dash and the following
                    // space. With no dash present, the start index is 1.
                    mensagemErro = String.Format("A informação: [{0}] possui valor inválido. </br> {1}", expresao, Evvavex.Util.TextoHelper.Substring(ex.Message, ex.Message.IndexOf("-") + 2));
                }


                // The schema exception is replaced by a plain Exception, so callers cannot catch
                // XmlSchemaValidationException.
                throw new Exception(mensagemErro);
            }
        }

        /// <summary>
        /// Creates or overwrites the file, then reads it back, so the returned document is what was
        /// written.
        /// </summary>
        internal static XmlDocument SalvaClasseDiscoSerializadaXml<T>(string caminhoXML, T classeSerializacao)
        {
            XmlSerializer serializa = new XmlSerializer(typeof(T));

            using (FileStream str = new FileStream(caminhoXML, FileMode.Create))
            {
                serializa.Serialize(str, classeSerializacao);
                str.Close();
            }

            return CarregarXmlParaXmlDocument(caminhoXML);
        }

        internal static bool SalvarXml(string xml, string fileName, bool preserveWhitespace = false)
        {
            try
            {
                // Blank arguments, malformed XML or a failed save all return false instead of
                // throwing.
                if (String.IsNullOrWhiteSpace(xml) || String.IsNullOrWhiteSpace(fileName))
                    return false;

                XmlDocument xmlDoc = CarregarXmlMemoria(xml, preserveWhitespace);
                xmlDoc.Save(fileName);
                return true;
            }
            catch
            {
                return false;
            }
        }

        internal static XmlDocument CarregarXmlParaXmlDocument(string caminhoXML, bool preserveWhitespace = false)
        {
            XmlDocument xmlDoc = new XmlDocument();

            // A blank or missing path yields an empty document instead of an exception;
            // CarregarXmlMemoria does the same for blank text.
            if (String.IsNullOrWhiteSpace(caminhoXML) || !File.Exists(caminhoXML))
                return xmlDoc;

            xmlDoc.PreserveWhitespace = preserveWhitespace;
            xmlDoc.Load(caminhoXML);
            return xmlDoc;
        }

        internal static XmlDocument CarregarXmlMemoria(string xml, bool preserveWhitespace = false)
        {
            XmlDocument xmlDoc = new XmlDocument();
            if (String.IsNullOrWhiteSpace(xml))
                return xmlDoc;

            xmlDoc.PreserveWhitespace = preserveWhitespace;
            xmlDoc.LoadXml(xml);
            return xmlDoc;
        }

        public static bool VerificaExistenciaElementoTag(XmlDocument xmlDoc, string tagName)
        {
            return xmlDoc.GetElementsByTagName(tagName).Count > 0;
        }

        public static string BuscaConteudoTag(XmlDocument xmlDoc, string tagName, int indice = 0)
        {
            if (VerificaExistenciaElementoTag(xmlDoc, tagName))
            {
                // Only the existence of some match is checked. For an indice past the last match
                // the indexer yields null, and reading InnerText throws.
                return xmlDoc.GetElementsByTagName(tagName)[indice].InnerText;
            }

            return System.String.Empty;
        }

        public static string BuscaTag(XmlDocument xmlDoc, string tagName, int indice = 0)
        {
            // local-name() matches the tag whatever its prefix or namespace, unlike
            // GetElementsByTagName in BuscaConteudoTag.
            var nodes = xmlDoc.SelectNodes("//*[local-name() = '" + tagName + "']");

            // Returns the element's full markup, tag included, or an empty string when fewer than
            // indice + 1 matches exist.
            if (nodes != null && nodes.Count > indice)
            {
                return nodes[indice].OuterXml;
            }
            else
                return String.Empty;
        }

        /// <summary>
        /// Converter um arquivo previamente serializado para uma classe.
        /// </summary>
        public static bool TryDeserializeXml<T>(string xmlSerializar, out T classeRetornoDesserializacao)
        {
            classeRetornoDesserializacao = default(T);
            try
            {
                using (TextReader reader = new StringReader(xmlSerializar))
                {
                    classeRetornoDesserializacao = (T)new XmlSerializer(typeof(T)).Deserialize(reader);
                    return true;
                }
            }
            catch (Exception)
            {
                // Malformed XML, or a root element that does not match T, lands here and returns
                // false with the out value left at default.
                return false;
            }
        }
    }
}
