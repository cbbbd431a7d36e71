using System;
using System.Xml;
using System.Xml.Linq;
using System.Linq;
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEventoR4Consulta;


namespace Jalritor.EFDReinf.UtilReinf
{
    public class XmlHelper
    {
        public string SalvarXML(XmlDocument xml, string pathArquivos, string nomeArquivo, Entidade.Reinf reinf = null)
        {
            // Verificando se existe o diretório, se não existir será criado
            if (!System.IO.Directory.Exists(pathArquivos))
                System.IO.Directory.CreateDirectory(pathArquivos);

            // Verificando se existe o diretório, se não existir será criado
            if (!System.IO.Directory.Exists(pathArquivos))
                System.IO.Directory.CreateDirectory(pathArquivos);

            // adicionado a barra no fim do caminho
            pathArquivos += @"\";

            string nomeArq;

            nomeArq = nomeArquivo;

            // definindo o atributo do tipo do xml, adicionando o nome do arquivo no caminho do xml
            if (reinf != null)
                reinf.IdArquivo = nomeArq;

            // Se o arquivo do xml já exitir, será deletado
            if (System.IO.File.Exists(pathArquivos + nomeArq))
                System.IO.File.Delete(pathArquivos + nomeArq);

            // Set before Save so the file keeps the document's whitespace as loaded instead of
            // being reindented.
            xml.PreserveWhitespace = true;

            string arq = pathArquivos + nomeArq;

            xml.Save(arq);

            // Returns the in-memory document text, not a re-read of the file.
            return xml.InnerXml;

        }

        public string GeraNomeArquivoReinf(string chaveReinf, Tipo_Prefixo_Arquivo_Reinf tpPrefixo)
        {
            // For example, key "ABC" with a prefix description "-x" gives "ABC-x.xml".
            return string.Format("{0}{1}.xml", chaveReinf, EnumHelper.RetornaDescricaoDoEnumerado(tpPrefixo, true));
        }

        public void AjustarXML(Entidade.Reinf reinf, XmlDocument xml)
        {
            TextoHelper.SubstituiCaracteresHTML(xml.GetElementsByTagName("Reinf"));

            // adicionando o atributo XMLNS na tag raiz do Reinf.  
            var xlmTAG = xml.GetElementsByTagName("Reinf");

            foreach (XmlNode node in xlmTAG)
            {
                // Only adds the attribute when it is absent, so repeated calls do not duplicate
                // it.
                if (node.Attributes["xmlns"] == null)
                {
                    var xlmNSAttribute = xml.CreateAttribute("xmlns");

                    xlmNSAttribute.Value = "http://www.portalfiscal.inf.br/nfe";

                    node.Attributes.Append(xlmNSAttribute);
                }
            }
        }

        public string RemoverNameSpaceXML(XmlDocument xml)
        {
            // Works on a reparsed copy of OuterXml, so the caller's XmlDocument keeps its
            // namespace declarations.
            XmlReader xmlReader = XmlReader.Create(new System.IO.StringReader(xml.OuterXml));

            XDocument xDoc = XDocument.Load(xmlReader);
            xDoc
                .Descendants()
                .Attributes()
                .Where(a => a.IsNamespaceDeclaration && a.Name != "xsi")
                .Remove();

            return xDoc.ToString();
        }

        /// <summary>
        /// Scans every "evento" element and keeps the body of the last one whose attribute matches,
        /// so with duplicate IDs the later event wins. Returns an empty string when none matches.
        /// </summary>
        public string PegarXML(XmlDocument xmlArq, string IDEvento, string atributo = "Id")
        {
            string strRetorno = "";

            // percorrendo a lista de XMLs de eventos para retornar apenas o que foi informado no parâmetro
            XmlNodeList listaNodes = xmlArq.GetElementsByTagName("evento");
            foreach (XmlNode item in listaNodes)
            {
                // encontrou o arquivo XML do evento informado no parâmetro

                if (item.Attributes[atributo].Value == IDEvento)
                { 
                    strRetorno = item.InnerXml; 
                }
            }

            return strRetorno;
        }

        public string PegarCampoXML(XmlDocument xmlArq, string Atributo, string Campo)
        {
            string strRetorno = "";

            // percorrendo a lista de XMLs de eventos para retornar apenas o que foi informado no parâmetro
            var blocoAtributo = xmlArq.GetElementsByTagName(Atributo);
            // With no matching block, the field lookup is skipped and an empty string is returned.
            if (blocoAtributo.Count > 0)
            {
                XmlNode con = FindNode(blocoAtributo, Campo);

                strRetorno = con.InnerXml.ToString();
            }

            return strRetorno;
        }

        /// <summary>
        /// Depth-first search in document order. A node is tested before its children, and the
        /// first match found is returned. Returns null when nothing matches or the list is empty.
        /// </summary>
        private XmlNode FindNode(XmlNodeList list, string nodeName)
        {
            XmlNode InnerNode = null;

            if (list.Count > 0)
            {
                foreach (XmlNode node in list)
                {
                    if (node.Name.Equals(nodeName))
                        return node;

                    if (node.HasChildNodes)
                    {
                        InnerNode = FindNode(node.ChildNodes, nodeName);
                        // Stop scanning siblings once a descendant match is found, so an earlier
                        // subtree beats a later sibling.
                        if (InnerNode != null)
                            break;
                    }
                }
            }

            return InnerNode;
        }

        /// <summary>
        /// Reads the attribute from the last element named tagName that carries it. A null Atributo
        /// is looked up as an empty name. Returns an empty string when no element has it.
        /// </summary>
        public string PegarIDXML(XmlDocument xmlArq, string Atributo, string tagName)
        {
            string strRetorno = "";

            // percorrendo a lista de XMLs de eventos para retornar apenas o que foi informado no parâmetro
            XmlNodeList listaNodes = xmlArq.GetElementsByTagName(tagName);
            foreach (XmlNode item in listaNodes)
            {
                if (item.Attributes[Atributo ?? ""] != null)
                {
                    strRetorno = item.Attributes[Atributo ?? ""].Value;
                }
            }

            return strRetorno;
        }

        
    }
}
