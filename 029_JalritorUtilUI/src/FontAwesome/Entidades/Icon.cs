/*
 * Describes one icon by name, hexadecimal code and character; ToString yields the character and
 * HtmlCode the HTML entity, so Code "F068" gives "&#xF068;".
 */
namespace Jalritor.Util.UI.FontAwesome.Entidades
{
    public class Icon
    {
        public string Name { get; set; }
        public string Code { get; set; }
        public string Unicode { get; set; }
        public string HtmlCode => $@"&#x{Code};";

        public override string ToString()
        {
            return Unicode;
        }
    }
}
