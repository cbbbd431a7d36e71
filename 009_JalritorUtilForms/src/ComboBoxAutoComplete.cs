using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Jalritor.Util.Forms
{
    /// <summary>
    /// A combo box that completes what is typed from its own items (the designer sets the
    /// AutoCompleteMode). Item is the chosen entry.
    /// </summary>
    public class ComboBoxAutoComplete : ComboBox
    {
        public ComboBoxAutoComplete()
        {
            AutoCompleteSource = AutoCompleteSource.ListItems;
        }

        /// <summary>
        /// The selected entry, or an empty one (no value, no text) when nothing is chosen.
        /// </summary>
        public ComboBoxAutoCompleteItem Item
        {
            get { return SelectedItem as ComboBoxAutoCompleteItem ?? new ComboBoxAutoCompleteItem(null, string.Empty); }
        }
    }

    public class ComboBoxAutoCompleteItem
    {
        public ComboBoxAutoCompleteItem(object value, string text)
        {
            Value = value;
            Text = text;
        }

        public object Value { get; set; }
        public string Text { get; set; }

        public override string ToString()
        {
            return Text;
        }
    }

    public static class ComboBoxAutoCompleteHelper
    {
        /// <summary>
        /// Fills the combo with the entries, after a blank one (value "0") when asked, and
        /// selects the first.
        /// </summary>
        public static void MontaCombo(ComboBoxAutoComplete combo, List<ComboBoxAutoCompleteItem> itens, bool primeiraLinhaEmBranco = false, string valueMember = "Value", string displayMember = "Text")
        {
            var lista = new List<ComboBoxAutoCompleteItem>();
            if (primeiraLinhaEmBranco)
                lista.Add(new ComboBoxAutoCompleteItem("0", string.Empty));
            if (itens != null)
                lista.AddRange(itens);

            combo.DataSource = null;
            combo.DisplayMember = displayMember;
            combo.ValueMember = valueMember;
            combo.DataSource = lista;
            if (lista.Count > 0)
                combo.SelectedIndex = 0;
        }

        /// <summary>
        /// Selects the entry whose value prints as the one given; false when there is none, and
        /// the selection stays as it was.
        /// </summary>
        public static bool MostraCombo(ComboBoxAutoComplete combo, object valor)
        {
            string texto = valor == null ? string.Empty : valor.ToString();
            var item = combo.Items.OfType<ComboBoxAutoCompleteItem>().FirstOrDefault(i => (i.Value == null ? string.Empty : i.Value.ToString()) == texto);
            if (item == null)
                return false;
            combo.SelectedItem = item;
            return true;
        }
    }
}
