// Plain stand-in for AjaxControlToolkit's HTML editor (the library is not served by any registry):
// a web control holding the HTML content; it loads no editor script.
using System.Web.UI.WebControls;

namespace AjaxControlToolkit.HTMLEditor
{
    public class Editor : WebControl
    {
        public string Content { get; set; }
    }
}
