using System.IO;
using System.Xml;

namespace Jalritor.Util
{
    /// <summary>
    /// XML files kept beside the program (logs and settings).
    /// </summary>
    public static class XMLHelper
    {
        /// <summary>
        /// The XML of the file in the folder, or null when there is no such file.
        /// </summary>
        public static XmlDocument ReaderXML(string diretorio, string arquivo)
        {
            string caminho = Path.Combine(diretorio, arquivo);
            if (!File.Exists(caminho))
                return null;

            var xml = new XmlDocument();
            xml.Load(caminho);
            return xml;
        }

        /// <summary>
        /// Writes the XML to the file in the folder (created when missing), replacing it; indented
        /// when identar is set.
        /// </summary>
        public static void SaveXML(XmlDocument xml, string diretorio, string arquivo, bool identar)
        {
            Directory.CreateDirectory(diretorio);
            using (var escritor = XmlWriter.Create(Path.Combine(diretorio, arquivo), new XmlWriterSettings { Indent = identar }))
                xml.Save(escritor);
        }
    }
}
