/*
 * Post-processes NF-e XML documents. It saves them to disk under a name built from chaveNfe and a
 * file type suffix, rewrites parts of the tree, and unpacks Base64 gzip content. No state is kept
 * between calls. AjustarXML, RemoverMotDesoneracao and AjustaQrCode change the XmlDocument they
 * receive in place, so the caller sees the edits.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.Util;
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml;

namespace Jalritor.NF_e.UtilNFe
{
    public class XmlHelper
    {
        /// <summary>
        /// Overwrites any file of the same name and returns the document's markup as a string. For
        /// chaveNfe "K" and a prefix whose description is "D", the file is pathArquivos\KD.xml.
        /// </summary>
        public string SalvarXML(XmlDocument xml, string chaveNfe, string pathArquivos, Tipo_Prefixo_Arquivo_NFE tpPrefixo)
        {
            if (!Directory.Exists(pathArquivos))
                Directory.CreateDirectory(pathArquivos);

            if (!Directory.Exists(pathArquivos))
                Directory.CreateDirectory(pathArquivos);

            pathArquivos += "\\";

            string nomeArquivo = string.Format("{0}{1}.xml",
                                        chaveNfe,
                                        EnumHelper.RetornaDescricaoDoEnumerado(tpPrefixo, true));

            if (File.Exists(pathArquivos + nomeArquivo))
                File.Delete(pathArquivos + nomeArquivo);

            // This is set before Save so that whitespace nodes are written as they are, rather
            // than the document being reformatted with indentation.
            xml.PreserveWhitespace = true;

            string nomAqui = pathArquivos + nomeArquivo;
            xml.Save(nomAqui);

            return xml.InnerXml;
        }

        /// <summary>
        /// The steps run in a fixed order: special characters are handled inside enviNFe elements,
        /// then NFe elements get the portal xmlns, then unmatched exemption reasons are removed.
        /// </summary>
        public void AjustarXML(NFe entNfe, XmlDocument xml)
        {
            //remove os caracteres especiais
            var caracteres = new CaracteresEspeciais();
            caracteres.RemoverCaracteresEspeciais(xml.GetElementsByTagName("enviNFe"));

            //adiciona o namespace ao node
            var listNfe = xml.GetElementsByTagName("NFe");


            foreach (XmlNode node in listNfe)
            {
                // An element that already has an xmlns attribute is left as it is, whatever the
                // attribute's value.
                if (node.Attributes["xmlns"] == null)
                {
                    XmlAttribute xmlnsAtribute = xml.CreateAttribute("xmlns");
                    xmlnsAtribute.Value = "http://www.portalfiscal.inf.br/nfe";
                    node.Attributes.Append(xmlnsAtribute);
                }
            }

            RemoverMotDesoneracao(xml);
        }

        /// <summary>
        /// Removes a reason element when its matching value element is absent, looking only at
        /// direct children. For example, an ICMS40 with motDesICMS but no vICMSDeson loses
        /// motDesICMS, while one that has both keeps both. ICMS10 checks only the ST pair, ICMS20
        /// to ICMS50 check only the non-ST pair, and ICMS70 and ICMS90 check both pairs.
        /// </summary>
        public void RemoverMotDesoneracao(XmlDocument xml)
        {
            foreach (XmlNode node in xml.GetElementsByTagName("ICMS10"))
            {
                if (node["vICMSSTDeson"] == null && node["motDesICMSST"] != null)
                    node.RemoveChild(node["motDesICMSST"]);
            }

            foreach (XmlNode node in xml.GetElementsByTagName("ICMS20"))
            {
                if (node["vICMSDeson"] == null && node["motDesICMS"] != null)
                    node.RemoveChild(node["motDesICMS"]);
            }

            foreach (XmlNode node in xml.GetElementsByTagName("ICMS30"))
            {
                if (node["vICMSDeson"] == null && node["motDesICMS"] != null)
                    node.RemoveChild(node["motDesICMS"]);
            }

            foreach (XmlNode node in xml.GetElementsByTagName("ICMS40"))
            {
                if (node["vICMSDeson"] == null && node["motDesICMS"] != null)
                    node.RemoveChild(node["motDesICMS"]);
            }

            foreach (XmlNode node in xml.GetElementsByTagName("ICMS41"))
            {
                if (node["vICMSDeson"] == null && node["motDesICMS"] != null)
                    node.RemoveChild(node["motDesICMS"]);
            }

            foreach (XmlNode node in xml.GetElementsByTagName("ICMS50"))
            {
                if (node["vICMSDeson"] == null && node["motDesICMS"] != null)
                    node.RemoveChild(node["motDesICMS"]);
            }

            foreach (XmlNode node in xml.GetElementsByTagName("ICMS70"))
            {
                if (node["vICMSDeson"] == null && node["motDesICMS"] != null)
                    node.RemoveChild(node["motDesICMS"]);

                if (node["vICMSSTDeson"] == null && node["motDesICMSST"] != null)
                    node.RemoveChild(node["motDesICMSST"]);
            }

            foreach (XmlNode node in xml.GetElementsByTagName("ICMS90"))
            {
                if (node["vICMSDeson"] == null && node["motDesICMS"] != null)
                    node.RemoveChild(node["motDesICMS"]);

                if (node["vICMSSTDeson"] == null && node["motDesICMSST"] != null)
                    node.RemoveChild(node["motDesICMSST"]);
            }

        }

        public byte[] DecompressGzip(XmlNode node)
        {
            // The node's text must be Base64; an invalid string makes Convert.FromBase64String
            // throw FormatException.
            byte[] bytesNode = Convert.FromBase64String(node.InnerText);

            return DecompressGzip(bytesNode);
        }

        /// <summary>
        /// Reads up to 1024 bytes at a time until Read returns 0, then returns everything
        /// collected. A 2500-byte result therefore needs at least three reads.
        /// </summary>
        public byte[] DecompressGzip(byte[] bytesNode)
        {

            using (MemoryStream output = new MemoryStream())
            {
                using (Stream inputStream = new MemoryStream(bytesNode))
                {
                    using (Stream stream = new GZipStream(inputStream, CompressionMode.Decompress))
                    {
                        const int size = 1024;
                        byte[] buffer = new byte[size];
                        int count = 0;
                        while ((count = stream.Read(buffer, 0, size)) > 0)
                        {
                            output.Write(buffer, 0, count);
                        }

                        return output.ToArray();
                    }
                }
            }

        }

        public void AjustaQrCode(XmlDocument xml)
        {
            // Only infNFeSupl elements that have a qrCode child are changed. Assigning InnerXml
            // re-parses the string, so qrCode ends up with a single CDATA child in place of its
            // former text.
            foreach (XmlNode node in xml.GetElementsByTagName("infNFeSupl"))
            {
                if (node["qrCode"] != null)
                {
                    // The escaped ampersands are restored before wrapping the text in CDATA. For
                    // example, "a=1&amp;b=2" becomes "<![CDATA[a=1&b=2]]>". Other escapes are left
                    // as they are.
                    node["qrCode"].InnerXml = "<![CDATA[" + node["qrCode"].InnerXml.Replace("&amp;", "&") + "]]>";
                }
            }
        }
    }
}
