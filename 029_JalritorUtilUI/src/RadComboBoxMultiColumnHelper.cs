/*
 * Resets a multi-column combo box, binds a list of entities to it, then applies the combo's shared
 * settings. The generic class runs the steps in a fixed order: clear, bind, then style. The
 * non-generic class holds those steps and two ways to select an item by value, which fall back to
 * the first item when nothing matches.
 */
using Jalritor.Util.UI.Controls;
using System.Collections.Generic;
using System.Linq;
using Telerik.Web.UI;

namespace Jalritor.Util.UI
{
	public static class RadComboBoxMultiColumnHelper<T>
		where T : IEntidade
	{
		public static void MontaComboBox(RadComboBoxMultiColumn radComboBox, List<T> listaDados, bool primeiraLinhaEmBranco = false)
		{
			// Clearing the selection and items first means a rebind never keeps items or a
			// selection from an earlier load.
			RadComboBoxMultiColumnHelper.MontaComboBoxAttibuteStyleClear(radComboBox);
			radComboBox.DataSource = listaDados;
			radComboBox.DataBind();
			RadComboBoxMultiColumnHelper.MontaComboBoxAttibuteStyle(radComboBox, primeiraLinhaEmBranco);
		}
	}

	public static class RadComboBoxMultiColumnHelper
	{
		public static void MontaComboBoxAttibuteStyleClear(RadComboBoxMultiColumn radComboBox)
		{
			radComboBox.ClearSelection();
			radComboBox.Items.Clear();
		}
		public static void MontaComboBoxAttibuteStyle(RadComboBoxMultiColumn radComboBox, bool primeiraLinhaEmBranco)
		{
			radComboBox.HighlightTemplatedItems = true;
			// A blank item with value "0" goes at index 0 on request, and also whenever binding
			// produced no items, so the combo is never left empty.
			if (primeiraLinhaEmBranco || radComboBox.Items.Count == 0)
				radComboBox.Items.Insert(0, new RadComboBoxItem("", "0"));
		}
		public static void MostraComboBox(RadComboBoxMultiColumn radComboBox, int? valor)
		{
			int index = 0;
			int indexRetorno = 0;

			for (index = 0; index < radComboBox.Items.Count; index++)
			{
				if (Evvavex.Util.ConversorHelper.Int(radComboBox.Items[index].Value) == valor)
				{
					indexRetorno = index;
					break;
				}
			}
			radComboBox.ClearSelection();
			radComboBox.SelectedIndex = indexRetorno;
		}

		public static void MostraComboBox(RadComboBoxMultiColumn radComboBox, string valor)
		{
			if (valor == null)
				valor = string.Empty;
			int index = 0;
			int indexRetorno = 0;
			// A null value becomes an empty string, which splits into a single empty entry. The
			// value "3,7" splits into "3" and "7".
			var valoresSelecionados = valor.Split(',').ToList();
			// Items are scanned in list order, so the first item found wins whatever the order in
			// the string. For "3,7" with item values "0", "7" and "3", index 1 is selected.
			for (index = 0; index < radComboBox.Items.Count; index++)
			{
				if (valoresSelecionados.Contains(radComboBox.Items[index].Value))
				{
					indexRetorno = index;
					break;
				}
			}
			radComboBox.ClearSelection();
			radComboBox.SelectedIndex = indexRetorno;
		}
	}
}
