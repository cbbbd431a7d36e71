using System.Windows.Forms;

namespace Jalritor.Util.Forms
{
    /// <summary>
    /// Clears the input and display controls of a Windows Forms screen.
    /// </summary>
    public static class LimparCamposHelper
    {
        /// <summary>
        /// Empties each control given: texts and labels lose their text, lists their selection,
        /// check boxes their mark, and a container has each of its controls cleared in turn.
        /// </summary>
        public static void Limpar(params Control[] controles)
        {
            foreach (var c in controles)
            {
                if (c == null)
                    continue;

                if (c is ComboBox comboBox)
                {
                    comboBox.SelectedIndex = -1;
                    if (comboBox.DropDownStyle != ComboBoxStyle.DropDownList)
                        comboBox.Text = string.Empty;
                }
                else if (c is ListBox listBox)
                    listBox.ClearSelected();
                else if (c is CheckBox checkBox)
                    checkBox.Checked = false;
                else if (c is RadioButton radioButton)
                    radioButton.Checked = false;
                else if (c is NumericUpDown numericUpDown)
                    numericUpDown.Value = numericUpDown.Minimum;
                else if (c is TextBoxBase || c is Label || c is MaskedTextBox)
                    c.Text = string.Empty;
                else if (c.HasChildren)
                {
                    var filhos = new Control[c.Controls.Count];
                    c.Controls.CopyTo(filhos, 0);
                    Limpar(filhos);
                }
            }
        }
    }
}
