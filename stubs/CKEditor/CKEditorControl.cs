// Plain stand-in for the CKEditor.NET server control (not served by any registry): a multi-line
// text box that keeps the editor configuration the code sets; it loads no editor script.
using System.Web.UI.WebControls;

namespace CKEditor.NET
{
    public enum EnterMode { P = 1, BR = 2, DIV = 3 }

    public class CKEditorConfig
    {
        public int baseFloatZIndex { get; set; } = 10000;
        public bool entities { get; set; } = true;
        public bool basicEntities { get; set; } = true;
        public object toolbar { get; set; }
        public string font_names { get; set; } = "Arial;Comic Sans MS;Courier New;Georgia;Lucida Sans Unicode;Tahoma;Times New Roman;Trebuchet MS;Verdana";
        public EnterMode enterMode { get; set; } = EnterMode.P;
        public EnterMode shiftEnterMode { get; set; } = EnterMode.BR;
        public string removePlugins { get; set; }
        public string language { get; set; }
        public string menu_groups { get; set; }
        public string extraPlugins { get; set; }
        public bool disableNativeSpellChecker { get; set; } = true;
    }

    public class CKEditorControl : TextBox
    {
        public CKEditorControl()
        {
            TextMode = TextBoxMode.MultiLine;
        }

        public CKEditorConfig config { get; } = new CKEditorConfig();

        public string BasePath { get; set; } = "~/ckeditor";
    }
}
