using System.Windows.Forms;

namespace Jalritor.Util.Forms
{
    public static class SetaFocusHelper
    {
        /// <summary>
        /// Moves the focus to the control; a text field gets its whole text selected, so the
        /// next key typed replaces it.
        /// </summary>
        public static void Focus(Control control)
        {
            if (control == null)
                return;
            control.Focus();
            if (control is TextBoxBase textBox)
                textBox.SelectAll();
        }
    }
}
