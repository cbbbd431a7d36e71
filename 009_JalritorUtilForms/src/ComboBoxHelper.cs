/*
 * Fills WinForms combo boxes from data tables, lists, serial port names, installed printers or
 * fixed serial-setting choices, and selects an item by its value. Every filler ends in the
 * DataTable overload of MontaCombo. That overload may insert a leading row with value "0" and
 * empty text, then binds the display and value members and selects the first row. Lists are first
 * converted to a table through ConversorHelper. MostraCombo works on an already bound combo by
 * stepping SelectedIndex until SelectedValue matches.
 */
using Evvavex.Util;
using Jalritor.Util.Forms.Balanca.Enumerados;
using System.Collections.Generic;
using System.Data;
using System.Drawing.Printing;
using System.IO.Ports;
using System.Windows.Forms;

namespace Jalritor.Util.Forms
{
    public static class ComboBoxHelper
    {
        #region Montar Combo

        /// <summary>
        /// Steps SelectedIndex through every item, so selection-change events fire at each step. If
        /// nothing matches, the combo is left on its last item. Matching is exact string equality
        /// against SelectedValue.ToString(), so the combo needs a ValueMember binding. An empty
        /// combo returns false without changing the selection.
        /// </summary>
        public static bool MostraCombo(ComboBox Combo, string Valor)
        {
            for (int i = 0; i < Combo.Items.Count; i++)
            {
                Combo.SelectedIndex = i;
                if (Combo.SelectedValue.ToString() == Valor)
                {
                    return true;
                }
            }
            return false;
        }

        public static bool MostraCombo(ComboBox Combo, int? Valor)
        {
            // A null int? becomes an empty string, so it does not match the blank row, whose value
            // is "0".
            return MostraCombo(Combo, Valor.ToString());
        }

        public static void MontaCombo(ComboBox Combo, DataTable data, bool primeiraLinhaEmBranco = false, string valueMember = "Cod", string displayMember = "Descricao")
        {
            // An empty table always gets the blank row, so that SelectedIndex = 0 below has a row
            // to select. The row is inserted into the caller's own table, and the value column
            // must accept the string "0".
            if (primeiraLinhaEmBranco || data.Rows.Count == 0)
            {
                DataRow linha = data.NewRow();
                linha[valueMember] = "0";
                linha[displayMember] = "";

                data.Rows.InsertAt(linha, 0);
            }

            // DisplayMember and ValueMember are set before DataSource, so the binding uses them as
            // soon as the data is attached.
            Combo.DisplayMember = displayMember;
            Combo.ValueMember = valueMember;
            Combo.DataSource = data;
            Combo.SelectedIndex = 0;
        }

        public static void MontaCombo<T>(ComboBox Combo, List<T> data, bool primeiraLinhaEmBranco = false, string valueMember = "Cod", string displayMember = "Descricao")
        {
            // valueMember and displayMember must name columns of the converted table; the defaults
            // are "Cod" and "Descricao".
            var dataTable = ConversorHelper.ListToDataTable<T>(data);

            MontaCombo(Combo, dataTable, primeiraLinhaEmBranco, valueMember, displayMember);
        }

        public static void MontaComboPortaCom(ComboBox combo, bool primeiraLinhaEmBranco = false)
        {
            // Each system port name serves as both value and text. With no ports, MontaCombo still
            // adds the blank row.
            string[] ports = SerialPort.GetPortNames();

            DataTable dataTable = new DataTable();
            dataTable.Columns.Add("Cod", typeof(string));
            dataTable.Columns.Add("Descricao", typeof(string));

            DataRow dataRow;
            foreach (var item in ports)
            {
                dataRow = dataTable.NewRow();
                dataRow["Cod"] = item;
                dataRow["Descricao"] = item;
                dataTable.Rows.Add(dataRow);
            }

            ComboBoxHelper.MontaCombo(combo, dataTable, primeiraLinhaEmBranco);
        }

        public static void MontaComboImpressoras(ComboBox combo)
        {
            DataTable dataTable = new DataTable();
            dataTable.Columns.Add("Cod", typeof(string));
            dataTable.Columns.Add("Descricao", typeof(string));

            DataRow dataRow;
            // Each installed printer name serves as both value and text, and the list is always
            // shown with a leading blank row whose value is "0".
            foreach (var item in PrinterSettings.InstalledPrinters)
            {
                dataRow = dataTable.NewRow();
                dataRow["Cod"] = item;
                dataRow["Descricao"] = item;
                dataTable.Rows.Add(dataRow);
            }

            ComboBoxHelper.MontaCombo(combo, dataTable, true);
        }

        /// <summary>
        /// Values are codes rather than display text. For example, choosing "1,5" stop bits gives
        /// SelectedValue "3", while "2" gives "2". An unlisted option leaves the list empty, so
        /// only the blank row appears.
        /// </summary>
        public static void MontaComboOpcaoBalanca(ComboBox combo, ConfiguracaoBalanca configuracaoBalanca, bool primeiraLinhaEmBranco = false)
        {
            List<ComboboxItem> comboboxItems = new List<ComboboxItem>();

            switch (configuracaoBalanca)
            {
                case ConfiguracaoBalanca.BitsDados:
                    comboboxItems.Add(new ComboboxItem { Text = "4", Value = "4" });
                    comboboxItems.Add(new ComboboxItem { Text = "5", Value = "5" });
                    comboboxItems.Add(new ComboboxItem { Text = "6", Value = "6" });
                    comboboxItems.Add(new ComboboxItem { Text = "7", Value = "7" });
                    comboboxItems.Add(new ComboboxItem { Text = "8", Value = "8" });
                    break;
                case ConfiguracaoBalanca.BitsParada:
                    comboboxItems.Add(new ComboboxItem { Text = "Nenhum", Value = "0" });
                    comboboxItems.Add(new ComboboxItem { Text = "1", Value = "1" });
                    comboboxItems.Add(new ComboboxItem { Text = "1,5", Value = "3" });
                    comboboxItems.Add(new ComboboxItem { Text = "2", Value = "2" });
                    break;
                case ConfiguracaoBalanca.Paridade:
                    comboboxItems.Add(new ComboboxItem { Text = "Nenhum", Value = "0" });
                    comboboxItems.Add(new ComboboxItem { Text = "Impar (Ood)", Value = "1" });
                    comboboxItems.Add(new ComboboxItem { Text = "Par (Even)", Value = "2" });
                    comboboxItems.Add(new ComboboxItem { Text = "Mark", Value = "3" });
                    comboboxItems.Add(new ComboboxItem { Text = "Space", Value = "4" });
                    break;
                case ConfiguracaoBalanca.TaxaTransmissao:
                    comboboxItems.Add(new ComboboxItem { Text = "2400", Value = "2400" });
                    comboboxItems.Add(new ComboboxItem { Text = "4800", Value = "4800" });
                    comboboxItems.Add(new ComboboxItem { Text = "7200", Value = "7200" });
                    comboboxItems.Add(new ComboboxItem { Text = "9600", Value = "9600" });
                    comboboxItems.Add(new ComboboxItem { Text = "14400", Value = "14400" });
                    comboboxItems.Add(new ComboboxItem { Text = "19200", Value = "19200" });
                    break;
                case ConfiguracaoBalanca.Fluxo:
                    comboboxItems.Add(new ComboboxItem { Text = "Nenhum", Value = "0" });
                    comboboxItems.Add(new ComboboxItem { Text = "XOn/XOff", Value = "1" });
                    comboboxItems.Add(new ComboboxItem { Text = "Request To Send", Value = "2" });
                    comboboxItems.Add(new ComboboxItem { Text = "Request To Send XOn/XOff", Value = "3" });
                    break;
                default:
                    break;
            }

            // Binds by the ComboboxItem property names "Value" and "Text" instead of the
            // "Cod"/"Descricao" defaults.
            ComboBoxHelper.MontaCombo(combo, comboboxItems, primeiraLinhaEmBranco, "Value", "Text");
        }

        #endregion

        #region Classes
        /// <summary>
        /// ToString returns Text, so an item added directly to Items, without data binding, shows
        /// its label.
        /// </summary>
        public class ComboboxItem
        {
            public string Text { get; set; }
            public object Value { get; set; }
            public override string ToString()
            {
                return Text;
            }
        }
        #endregion
    }
}
