namespace Jalritor.SAT.XML
{
    internal class Util
    {
        /// <summary>
        /// Only the exact declaration '&lt;?xml version="1.0"?&gt;' is removed; a declaration with
        /// encoding or other attributes stays.
        /// </summary>
        public static string AjustarCamposXML(string xml)
        {
            //Retira a tag xml
            xml = xml.Replace("<?xml version=\"1.0\"?>", string.Empty);
            //Altera aspas duplas para aspas simples-- jeito de utilização no SAT
            xml = xml.Replace("\"", "'");
            return xml;
        }
    }
}
