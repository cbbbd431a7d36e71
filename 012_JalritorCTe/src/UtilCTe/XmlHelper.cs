/*
 * Prepares, stores and packs CTe XML. AjustarXML adjusts a document in place: it runs
 * TextoHelper.SubstituiCaracteresHTML over the infCte elements, adds an xmlns attribute to each
 * CTe element that lacks one, and removes any xmlns attribute from rodo and rodoOS elements.
 * SalvarXML writes a document to a directory under a name built from the key and a prefix
 * description, then returns its InnerXml. The Gzip and Base64 methods convert between XML text,
 * compressed bytes and Base64 strings.
 */
using Evvavex.Util;
using System.IO;
using System.IO.Compression;
using System.Text;
using System.Xml;

namespace Jalritor.CT_e.UtilCTe
{
    public class XmlHelper
    {
        /// <summary>
        /// Salva o XML no diretório informado
        /// </summary>
        /// <param name="xml">Xml a ser salvo</param>
        /// <param name="chaveCte">Chave CTe</param>
        /// <param name="pathArquivos">Caminho do diretorio</param>
        /// <param name="tpPrefixo">Prefixo do nome do arquivo</param>
        public string SalvarXML(XmlDocument xml, string chaveCte, string pathArquivos, Tipo_Prefixo_Arquivo_CTE tpPrefixo)
        {
            if (!Directory.Exists(pathArquivos))
                Directory.CreateDirectory(pathArquivos);

            if (!Directory.Exists(pathArquivos))
                Directory.CreateDirectory(pathArquivos);

            // A backslash is appended in every case, so the joined path uses Windows separators.
            pathArquivos += @"\";

            // The name is the key followed by the prefix enum's description from EnumHelper. An
            // existing file with that name is deleted first, so the new one replaces it.
            string nomeArquivo = string.Format("{0}{1}.xml", chaveCte, EnumHelper.RetornaDescricaoDoEnumerado(tpPrefixo, true));

            if (File.Exists(pathArquivos + nomeArquivo))
                File.Delete(pathArquivos + nomeArquivo);

            xml.PreserveWhitespace = true;

            string caminho = pathArquivos + nomeArquivo;

            xml.Save(caminho);

            // The returned text is the InnerXml of the in-memory document, not the file content
            // read back from disk.
            return xml.InnerXml;
        }

        public void AjustarXML(XmlDocument xml)
        {
            TextoHelper.SubstituiCaracteresHTML(xml.GetElementsByTagName("infCte"));

            XmlNodeList list;

            list = xml.GetElementsByTagName("CTe");//pega cte
            foreach (XmlNode item in list)
            {
                // Adding xmlns as an attribute only affects the written text; the element's
                // NamespaceURI in memory stays unchanged.
                if (item.Attributes["xmlns"] == null)
                {
                    XmlAttribute attrXmlns = xml.CreateAttribute("xmlns");
                    attrXmlns.Value = "http://www.portalfiscal.inf.br/cte";
                    item.Attributes.Append(attrXmlns);
                }
            }

            list = xml.GetElementsByTagName("rodo"); //pega CTE rodoviario
            foreach (XmlNode item in list)
            {
                // Only an existing xmlns attribute is removed; rodo elements without one are left
                // untouched.
                if (item.Attributes["xmlns"] != null)
                {
                    XmlAttribute attrXmlns = null;
                    attrXmlns = item.Attributes["xmlns"];
                    item.Attributes.Remove(attrXmlns);
                }
            }

            list = xml.GetElementsByTagName("rodoOS"); //pega CTE rodoviário
            foreach (XmlNode item in list)
            {
                if (item.Attributes["xmlns"] != null)
                {
                    XmlAttribute attrXmlns = null;
                    attrXmlns = item.Attributes["xmlns"];
                    item.Attributes.Remove(attrXmlns);
                }
            }
        }

        public static byte[] CompressGzip(string xmlString)
        {
            byte[] xmlStringBytes = Encoding.UTF8.GetBytes(xmlString);
            using (MemoryStream msOutput = new MemoryStream())
            {
                using (GZipStream gzip = new GZipStream(msOutput, CompressionMode.Compress))
                { 
                    // The gzip stream is disposed before ToArray, which flushes its final block
                    // and footer into msOutput; reading the buffer earlier would give truncated
                    // output.
                    gzip.Write(xmlStringBytes, 0, xmlStringBytes.Length);
                }
                return msOutput.ToArray();
            }
        }

        public byte[] DecompressGzip(byte[] bytesNode)
        {
            using (MemoryStream msOutput = new MemoryStream())
            {
                using (Stream msInput = new MemoryStream(bytesNode))
                {
                    using (Stream gzip = new GZipStream(msInput, CompressionMode.Decompress))
                    {
                        // Reads in 1024-byte chunks until Read returns 0, the end of the
                        // decompressed data. Input that is not valid gzip throws.
                        byte[] bytes = new byte[1024];
                        int n;
                        while ((n = gzip.Read(bytes, 0, bytes.Length)) > 0)
                        {
                            msOutput.Write(bytes, 0, n);
                        }
                        return msOutput.ToArray();
                    }
                }
            }
        }

        public static string ToBase64(byte[] data)
        {
            return System.Convert.ToBase64String(data);
        }

        public static byte[] FromBase64(string base64String)
        {
            // Text that is not valid Base64 throws FormatException.
            return System.Convert.FromBase64String(base64String);
        }
    }
}
