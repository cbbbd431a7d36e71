using System.Text;

namespace Jalritor.NFS_e.Helpers
{
    internal class AjustaRetorno
    {
        /// <summary>
        /// Metodo projetado para remover caracteres especiais quando componentes XML estão á frente do arquivo e não deveriam. Exemplo: ? (sinal de incorreta: 63 na tabela ASCII) ?<?xml...
        /// </summary>
        /// <param name="Xml">String que representa o XML</param>
        /// <returns>string xml ajustada na apresentação</returns>
        internal static string RemoveCaracteresEspeciaisXML(string Xml)
        {
            string NumAscii = "";
            byte[] ascii;
            // Only the first character is ever tested. A character outside ASCII also encodes as
            // 63, so a leading byte-order mark is dropped too.
            for (int i = 0; i < Xml.Length; i++)
            {
                NumAscii += Xml[i].ToString();
                ascii = Encoding.ASCII.GetBytes(NumAscii);
                if (i == 0 && ascii[0] == 63)
                {
                    // Removes a single character only; an empty string returns unchanged.
                    Xml = Xml.Remove(0, 1);
                    break;
                }
            }
            return Xml;
        }
    }
}
