/*
 * Sets up a rich-text editor control with a shared default configuration in the constructor, then
 * narrows it for each instance in OnLoad according to four boolean flags. The flags are assigned
 * from markup or code before the Load stage, so OnLoad sees their final values before it calls
 * base.OnLoad.
 */
using CKEditor.NET;
using System;
using System.Web;
using System.Web.UI;

namespace Jalritor.Util.UI.Controls
{
    public class CKEditorControl : CKEditor.NET.CKEditorControl
    {

        /// <summary>
        /// When true, OnLoad swaps in a minimal toolbar with the Newplugin button and takes
        /// precedence over EditorRespostaPadrao and AjustarUrlImagem.
        /// </summary>
        public bool EditorTemplate { get; set; } = false;
        public bool EditorRespostaPadrao { get; set; } = false;
        public bool AjustarUrlImagem { get; set; } = false;
        /// <summary>
        /// Defaults to false, so the pastefromword plugin is removed unless a page sets this to
        /// true.
        /// </summary>
        public bool pastefromword { get; set; } = false;

        /// <summary>
        /// Sets the defaults every instance starts with; OnLoad may later overwrite toolbar,
        /// extraPlugins and removePlugins.
        /// </summary>
        public CKEditorControl()
            : base()
        {
            this.config.baseFloatZIndex = 10003;
            this.config.entities = false; //Salva acentos como acentos e não códigos
            this.config.basicEntities = false;
            this.BasePath = "~/Scripts/ckeditor";
            this.config.toolbar = new[]
            {
                new object[] { "Bold", "Italic", "Underline", "Strike", "-" },
                new object[] { "Font", "FontSize", "Format", "-" },
                new object[] { "TextColor", "BGColor", "-" },
                new object[] { "JustifyLeft", "JustifyCenter", "JustifyRight", "JustifyBlock", "Outdent", "Indent", "-" },
                new object[] { "Subscript", "Superscript", "-" },
                new object[] { "NumberedList", "BulletedList", "-" },
                new object[] { "Image", "Youtube", "Table", "HorizontalRule", "Smiley", "SpecialChar", "PageBreak", "-" },
                new object[] { "ShowBlocks", "Maximize", "-", "Source", "-", "Link" }
            };
            this.config.font_names = "Century Gothic;" + this.config.font_names;
            // Enter inserts a line break and Shift+Enter starts a new paragraph, the reverse of
            // the editor's usual pairing.
            this.config.enterMode = EnterMode.BR;
            this.config.shiftEnterMode = EnterMode.P;
            // A static client ID makes the rendered element id equal the server-side ID.
            this.ClientIDMode = System.Web.UI.ClientIDMode.Static;
            this.config.removePlugins = "elementspath,iframe";
            this.config.language = "pt-br";
            this.config.menu_groups = " ";
            this.config.extraPlugins = "pastebase64,youtube";
            this.config.disableNativeSpellChecker = false;
        }

        protected override void OnLoad(EventArgs e)
        {
            // Only one branch runs, checked in this order; with EditorTemplate and
            // AjustarUrlImagem both true, only the template toolbar is applied.
            if (EditorTemplate)
            {
                this.config.toolbar = new[]
                {
                    new object[] {"Bold", "Italic", "-" },
                    new object[] { "Newplugin" }
                };

                // Assignment replaces "pastebase64,youtube", so template editors load only
                // newplugin.
                this.config.extraPlugins = "newplugin";
            }
            else if (EditorRespostaPadrao)
            {
                this.config.toolbar = new[]
                {
                    new object[] { "Bold", "Italic", "-" }
                };
            }
            else if (AjustarUrlImagem)
            {
                // Appends rather than replaces, giving "pastebase64,youtube,convertCurrentUrl".
                this.config.extraPlugins += ",convertCurrentUrl";
            }

            if (!pastefromword)
                this.config.removePlugins = "pastefromword";

            base.OnLoad(e);
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
        }

    }
}
