/*
 * XML helpers for saving documents to disk, stripping special characters under MDFe elements,
 * packing and unpacking text as gzip plus Base64, and removing default namespaces. There are two
 * packing formats. CompressGZip and DecompressGzip use bare gzip bytes in Base64. Compacta and
 * Descompacta put a 4-byte length of the uncompressed UTF-8 text before the gzip bytes. The two
 * formats cannot be read by each other's decoder. The methods share no state.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using Evvavex.Util;
using Jalritor.MDF_e.Entidade;

namespace Jalritor.MDF_e.UtilMDFe
{
    /// <summary>
    /// Classe auxiliar para xml
    /// </summary>
    public class XmlHelper
    {
        /// <summary>
        /// Salva o xml em disco.
        /// </summary>
        /// <param name="xml"></param>
        /// <param name="chaveNfe"></param>
        /// <param name="pathArquivos"></param>
        /// <param name="tpPrefixo"></param>
        /// <returns></returns>
        public string SalvarXML(XmlDocument xml, string chaveNfe, string pathArquivos, Tipo_Prefixo_Arquivo_MDFE tpPrefixo)
        {

            if (!Directory.Exists(pathArquivos))
                Directory.CreateDirectory(pathArquivos);

            if (!Directory.Exists(pathArquivos))
                Directory.CreateDirectory(pathArquivos);

            // Paths are joined with a backslash, so pathArquivos should not already end with one.
            pathArquivos += "\\";

            // The file name is the key, then the text EnumHelper returns for tpPrefixo, then
            // ".xml".
            string nomeArquivo = string.Format("{0}{1}.{2}", chaveNfe, EnumHelper.RetornaDescricaoDoEnumerado(tpPrefixo, true),"xml");

            // Any existing file with the same name is deleted before Save writes the document.
            if (File.Exists(pathArquivos + nomeArquivo))
                File.Delete(pathArquivos + nomeArquivo);

            xml.PreserveWhitespace = true;

            string pathXML = pathArquivos + nomeArquivo;

            xml.Save(pathXML);

            // Returns the document's markup, not the path of the saved file.
            return xml.InnerXml;
        }

        /// <summary>
        /// Ajusstar o Xml antes de enviar para a sefaz.
        /// </summary>
        /// <param name="entMDdfe"></param>
        /// <param name="xml"></param>
        public void AjustarXML(MDFe entMDdfe, XmlDocument xml)
        {
            CaracteresEspeciais caracteres = new CaracteresEspeciais();

            // Only elements named MDFe are passed to the cleaner; the entMDdfe argument is not
            // used.
            caracteres.RemoverCaracteresEspeciais(xml.GetElementsByTagName("MDFe"));
        }

        /// <summary>
        /// Compactar uma string utilizando GZip.
        /// </summary>
        /// <param name="text">String necessitando ser compactata</param>
        /// <returns>String de retorno.</returns>
        public string CompressGZip(string text)
        {
            byte[] txt = System.Text.Encoding.UTF8.GetBytes(text);

            MemoryStream ms_teste = new MemoryStream();

            // leaveOpen is true so ms_teste survives the GZipStream's disposal. Disposing the
            // GZipStream writes the gzip footer, so the bytes are read only after the using block.
            using (GZipStream zip = new System.IO.Compression.GZipStream(ms_teste, System.IO.Compression.CompressionMode.Compress, true))
            {
                zip.Write(txt, 0, txt.Length);
            }

            ms_teste.Position = 0;

            MemoryStream outStream = new MemoryStream();

            // ms_teste.Length is the complete gzip output, which is copied out in one Read before
            // Base64 encoding.
            byte[] compressed = new byte[ms_teste.Length];

            ms_teste.Read(compressed, 0, compressed.Length);

            return Convert.ToBase64String(compressed);
        }

        /// <summary>
        /// Descompactar uma string GZip de base 64.
        /// </summary>
        /// <param name="dados"></param>
        /// <returns></returns>
        public byte[] DecompressGzip(string dados)
        {
            byte[] bytes64 = Convert.FromBase64String(dados);
            // Decodes Base64 first; invalid Base64 throws FormatException before any
            // decompression.
            return DecompressGzip(bytes64);
        }

        /// <summary>
        /// Descompactar uma string GZip de base 64.
        /// </summary>
        /// <param name="bytesDados">bytes</param>
        /// <returns></returns>
        public byte[] DecompressGzip(byte[] bytesDados)
        {
            using (MemoryStream memoryStream = new MemoryStream())
            {
                using (Stream stream = new MemoryStream(bytesDados))
                {
                    using (Stream gzip = new GZipStream(stream, CompressionMode.Decompress))
                    {
                        // Reads in 1024-byte chunks until Read returns 0, because the uncompressed
                        // size is not known in advance.
                        var buffer = new byte[1024];
                        int nRead;
                        while ((nRead = gzip.Read(buffer, 0, buffer.Length)) > 0)
                        {
                            memoryStream.Write(buffer, 0, nRead);
                        }
                        return memoryStream.ToArray();
                    }
                }
            }
        }

        /// <summary>
        /// Método compactar gzip contendo uma base 64.
        /// </summary>
        /// <param name="text"></param>
        /// <returns></returns>
        public string Compacta(string text)
        {
            byte[] txt = System.Text.Encoding.UTF8.GetBytes(text);

            MemoryStream ms_teste = new MemoryStream();

            using (GZipStream zip = new GZipStream(ms_teste, CompressionMode.Compress, true))
            {
                zip.Write(txt, 0, txt.Length);
            }

            ms_teste.Position = 0;

            MemoryStream outStream = new MemoryStream();

            byte[] compressed = new byte[ms_teste.Length];

            ms_teste.Read(compressed, 0, compressed.Length);

            // The layout is a 4-byte length followed by the gzip bytes. For example, 1000 bytes of
            // text compressing to 300 bytes give a 304-byte buffer whose first four bytes hold
            // 1000, in BitConverter's byte order.
            byte[] gzBuffer = new byte[compressed.Length + 4];

            System.Buffer.BlockCopy(compressed, 0, gzBuffer, 4, compressed.Length);

            System.Buffer.BlockCopy(System.BitConverter.GetBytes(txt.Length), 0, gzBuffer, 0, 4);

            return Convert.ToBase64String(gzBuffer);
        }

        /// <summary>
        /// Método que descompacta o gzip contendo uma base 64.
        /// </summary>
        /// <param name="compressedText"></param>
        /// <returns></returns>
        public string Descompacta(string compressedText)
        {
            byte[] gzBuffer = Convert.FromBase64String(compressedText);

            using (MemoryStream ms = new MemoryStream())
            {
                // Reads the length prefix written by Compacta; the output buffer is sized exactly
                // to it.
                int msgLength = BitConverter.ToInt32(gzBuffer, 0);

                ms.Write(gzBuffer, 4, gzBuffer.Length - 4);

                byte[] buffer = new byte[msgLength];

                ms.Position = 0;

                using (GZipStream zip = new System.IO.Compression.GZipStream(ms, System.IO.Compression.CompressionMode.Decompress))
                {
                    int totalLido = 0;
                    // Read may return fewer bytes than asked, so the loop repeats until the buffer
                    // is full or the stream ends. If the stream ends early, the remaining bytes
                    // stay zero.
                    while (totalLido < buffer.Length)
                    {
                        int lido = zip.Read(buffer, totalLido, buffer.Length - totalLido);
                        if (lido <= 0)
                            break;
                        totalLido += lido;
                    }
                }

                return Encoding.UTF8.GetString(buffer);
            }
        }

        /// <summary>
        /// Método para remover namespace.
        /// </summary>
        /// <param name="xml"></param>
        /// <returns></returns>
        public string RemoverNameSpaceXML(XmlDocument xml)
        {
            XmlReader reader = XmlReader.Create(new StringReader(xml.OuterXml));

            XDocument doc = XDocument.Load(reader);

            // Selects only default-namespace declarations named "xmlns"; prefixed declarations
            // such as xmlns:ds are kept.
            IEnumerable<XAttribute> xAttributes = doc.Descendants().Attributes().Where(a => a.IsNamespaceDeclaration && a.Name == "xmlns");

            foreach (var item in doc.Descendants().Attributes())
            {
                var chave = item.Name.LocalName;
            }

            // The namespace values are copied into a list before Remove, because xAttributes is a
            // lazy query and would find nothing once the attributes are gone.
            List<string> nsPadrao = xAttributes.Select(a => a.Value).ToList();

            xAttributes.Remove();

            // An element loses its namespace only when it is in a removed default namespace and no
            // prefix is bound to that namespace. Renaming it to LocalName puts it in no namespace,
            // so an MDFe element declared with the default namespace becomes plain MDFe.
            foreach (XElement elemento in doc.Descendants().Where(e => nsPadrao.Contains(e.Name.NamespaceName) && e.GetPrefixOfNamespace(e.Name.Namespace) == null))
                elemento.Name = elemento.Name.LocalName;

            // XDocument.ToString returns indented markup without the XML declaration.
            return doc.ToString();
        }
    }
}
