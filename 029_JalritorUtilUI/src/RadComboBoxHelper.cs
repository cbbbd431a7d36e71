/*
 * Fills Telerik RadComboBox controls from tables, dictionaries, lists, enums or fixed code lists,
 * sets which values are shown as chosen, and reads back what the user checked. Most binding
 * methods follow one order: MontaComboBoxAttibuteStyleClear empties the control, DataBind loads
 * the items, then MontaComboBoxAttibuteStyle adds the blank first row and sets either
 * single-choice filtering or checkbox mode. MontaComboBoxWebService instead sets up on-demand
 * loading from a web service. The tree-view methods expect a RadTreeView inside the template of
 * the combo's first item.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Serialization;
using System.Collections.Generic;
using System.Data;
using Evvavex.Util;
using System.Data.Common;
using Telerik.Web.UI;

namespace Jalritor.Util.UI
{
	public static class RadComboBoxHelper
	{

		/// <summary>
		/// A Valor of zero or less leaves the combo empty. Otherwise one selected item carrying
		/// Valor and Texto is added, so a known value can be shown without loading the full list.
		/// </summary>
		public static void MontaMostraComboBox(RadComboBox ComboBox, int Valor, string Texto)
		{
			ComboBox.ClearSelection();
			ComboBox.Items.Clear();
			if (Valor > 0)
			{
				Telerik.Web.UI.RadComboBoxItem item = new Telerik.Web.UI.RadComboBoxItem();
				item.Text = Texto;
				item.Value = Valor.ToString();
				item.Selected = true;
				ComboBox.Items.Add(item);
				ComboBox.Text = Texto;
				ComboBox.DataBind();
			}
		}

		/// <summary>
		/// Clears items and selection but puts Texto into the input, so the text shows while no
		/// item is selected.
		/// </summary>
		public static void MostraComboBoxTextAutoComplete(RadComboBox ComboBox, string Texto)
		{
			ComboBox.ClearSelection();
			ComboBox.Items.Clear();
			ComboBox.Text = Texto;
			ComboBox.DataBind();
		}

		/// <summary>
		/// Empties items and selection and turns automatic load-on-demand off;
		/// MontaComboBoxAttributeStyleWebService is where it is turned back on.
		/// </summary>
		public static void MontaComboBoxAttibuteStyleClear(RadComboBox ComboBox)
		{
			ComboBox.ClearSelection();
			ComboBox.Items.Clear();
			ComboBox.EnableAutomaticLoadOnDemand = false;
		}
		public static void MontaComboBoxAttibuteStyle(RadComboBox ComboBox, bool primeiraLinhaEmBranco, bool mostraCheckBox)
		{
			// Empties the web service method and path that MontaComboBoxWebService may have set,
			// so the combo is no longer tied to a service.
			ComboBox.WebServiceSettings.Method = "";
			ComboBox.WebServiceSettings.Path = "";
			ComboBox.EnableAutomaticLoadOnDemand = false;
			ComboBox.ShowMoreResultsBox = false;
			ComboBox.CheckBoxes = mostraCheckBox;
			// The blank row (text "", value "0") is inserted when asked for, or when binding
			// produced no items. In the second case it guarantees that item 0 exists, so
			// SelectedItem below is not null.
			if (primeiraLinhaEmBranco || ComboBox.Items.Count == 0)
				ComboBox.Items.Insert(0, new RadComboBoxItem("", "0"));
			if (!mostraCheckBox)
			{
				// Single-choice mode: the first item is selected and its text copied into the
				// input, which leaves the input empty when that item is the blank row.
				ComboBox.EnableItemCaching = true;
				ComboBox.Filter = RadComboBoxFilter.Contains;
				ComboBox.MarkFirstMatch = true;
				ComboBox.EnableVirtualScrolling = false;
				ComboBox.EnableLoadOnDemand = true;
				ComboBox.SelectedIndex = 0;
				ComboBox.Text = ComboBox.SelectedItem.Text;
			}
			else
			{
				ComboBox.Text = string.Empty;
				ComboBox.SelectedIndex = -1;
				ComboBox.ClearSelection();
				ComboBox.EnableCheckAllItemsCheckBox = true;
				ComboBox.Localization.CheckAllString = @"Selecionar Todos";
				ComboBox.CheckedItemsTexts = RadComboBoxCheckedItemsTexts.DisplayAllInInput;
				ComboBox.Filter = RadComboBoxFilter.Contains;
			}
		}

		public static void MontaComboBoxAttributeStyleWebService(RadComboBox ComboBox)
		{
			// Items arrive on demand, in pages, with "more results" shown. Custom text is allowed,
			// so typed text that matches no item stays in the input.
			ComboBox.EnableAutomaticLoadOnDemand = true;
			ComboBox.ShowMoreResultsBox = true;
			ComboBox.EnableVirtualScrolling = true;
			ComboBox.EnableItemCaching = true;
			ComboBox.Filter = RadComboBoxFilter.Contains;
			ComboBox.AllowCustomText = true;
			ComboBox.MarkFirstMatch = true;
		}
		public static void MostraComboBox(this RadComboBox ComboBox, int? Valor)
		{
			// indexRetorno starts at 0, so a value with no match selects the first item, which is
			// the blank row when one was added.
			int index = 0;
			int indexRetorno = 0;

			if (ComboBox.CheckBoxes)
			{
				// Every item is set checked or unchecked, so only items whose value equals Valor
				// end up checked. A null Valor matches none.
				foreach (RadComboBoxItem item in ComboBox.Items)
				{
					if (Evvavex.Util.ConversorHelper.Int(item.Value) == Valor)
						item.Checked = true;
					else
						item.Checked = false;
				}
				ComboBox.CheckBoxes = true;
				// A null int? gives "" from ToString, so a null Valor sets an empty SelectedValue.
				ComboBox.SelectedValue = Valor.ToString();
			}
			else
			{
				for (index = 0; index < ComboBox.Items.Count; index++)
				{
					if (Evvavex.Util.ConversorHelper.Int(ComboBox.Items[index].Value) == Valor)
					{
						indexRetorno = index;
						break;
					}
				}
				// ClearSelection runs before the index is set, so no earlier item stays marked as
				// selected.
				ComboBox.ClearSelection();
				ComboBox.SelectedIndex = indexRetorno;
			}
		}
		public static void MostraComboBox(this RadComboBox ComboBox, string Valor)
		{
			if (Valor == null)
				Valor = string.Empty;
			int index = 0;
			int indexRetorno = 0;
			// A comma list can name several values: "3,7" splits into "3" and "7". Parts are not
			// trimmed, so "3, 7" yields " 7", which does not match "7". An empty string splits to
			// one empty part.
			List<string> valoresSelecionados = Valor.Split(',').ToList();
			if (ComboBox.CheckBoxes)
			{
				foreach (RadComboBoxItem item in ComboBox.Items)
				{
					if (valoresSelecionados.Contains(item.Value))
						item.Checked = true;
					else
						item.Checked = false;
				}
				ComboBox.CheckBoxes = true;
				// SelectedValue is set only for zero or one value; with several values only the
				// check marks record the choice.
				if (valoresSelecionados.Count <= 1)
					ComboBox.SelectedValue = Valor;
			}
			else
			{
				// The first item in item order whose value is in the list wins. With "7,3" and
				// items 3 then 7, item 3 is selected.
				for (index = 0; index < ComboBox.Items.Count; index++)
				{
					if (valoresSelecionados.Contains(ComboBox.Items[index].Value))
					{
						indexRetorno = index;
						break;
					}
				}
				ComboBox.ClearSelection();
				ComboBox.SelectedIndex = indexRetorno;
			}
		}

		public static void MostraComboBoxTreeView(RadComboBox comboBox, string nomeTreeView, string valor)
		{
			// Item 0 must exist. A missing tree returns null and nothing happens; a control of
			// another type makes the cast throw.
			var tree = (RadTreeView)comboBox.Items[0].FindControl(nomeTreeView);
			if (tree != null)
			{
				foreach (var node in tree.GetAllNodes())
				{
					if (node.Value == valor)
					{
						node.Selected = true;
						comboBox.Items[0].Value = valor;
						comboBox.SelectedValue = valor;
						// The hierarquia attribute, when not blank, is shown instead of the node's
						// own text, both in item 0 and in the input.
						if (string.IsNullOrWhiteSpace(node.Attributes["hierarquia"]))
							comboBox.Items[0].Text = node.Text;
						else
							comboBox.Items[0].Text = node.Attributes["hierarquia"];
						comboBox.Text = comboBox.Items[0].Text;
						// Stops at the first matching node. When no node matches, the combo is
						// left unchanged.
						return;
					}
				}
			}
		}
		public static void MostraCheckboxComboBoxTreeView(RadComboBox comboBox, string nomeTreeView, List<string> valores)
		{
			var tree = (RadTreeView)comboBox.Items[0].FindControl(nomeTreeView);
			if (tree != null)
			{
				foreach (var node in tree.GetAllNodes())
				{
					// Only checks nodes that match; nodes that were already checked stay checked.
					foreach (string valor in valores)
					{
						if (node.Value == valor)
						{
							node.Checked = true;
						}
					}
				}
			}
		}
		public static void MontaComboBox(this RadComboBox ComboBox, DataTable data, bool primeiraLinhaEmBranco = false, bool mostraCheckBox = false, string dataValueField = "Cod", string dataTextField = "Descricao")
		{
			// Clear, bind, then style. Styling after DataBind puts the blank row in front of the
			// bound items and lets the first-item selection see them.
			MontaComboBoxAttibuteStyleClear(ComboBox);
			ComboBox.DataValueField = dataValueField;
			ComboBox.DataTextField = dataTextField;
			ComboBox.DataSource = data;
			ComboBox.DataBind();
			MontaComboBoxAttibuteStyle(ComboBox, primeiraLinhaEmBranco, mostraCheckBox);
		}
		public static void MontaComboBox(this RadComboBox ComboBox, IDictionary<string, string> data, bool primeiraLinhaEmBranco = false, bool mostraCheckBox = false)
		{
			MontaComboBoxAttibuteStyleClear(ComboBox);
			// A dictionary binds through its KeyValuePair properties, Key as the value and Value
			// as the text.
			ComboBox.DataValueField = "Key";
			ComboBox.DataTextField = "Value";
			ComboBox.DataSource = data;
			ComboBox.DataBind();
			MontaComboBoxAttibuteStyle(ComboBox, primeiraLinhaEmBranco, mostraCheckBox);
		}

		public static void MontaComboBox<T>(RadComboBox ComboBox, bool primeiraLinhaEmBranco = false, bool mostraCheckBox = false)
		where T : Enum
		{
			MontaComboBoxAttibuteStyleClear(ComboBox);
			ComboBox.DataValueField = "Key";
			ComboBox.DataTextField = "Value";
			// Items come from EnumHelper.RetornaListaDoEnumeradoValores and are bound by Key and
			// Value, like the dictionary overloads.
			ComboBox.DataSource = EnumHelper.RetornaListaDoEnumeradoValores<T>(true);
			ComboBox.DataBind();
			MontaComboBoxAttibuteStyle(ComboBox, primeiraLinhaEmBranco, mostraCheckBox);
		}

		public static void MontaComboBox(this RadComboBox ComboBox, IDictionary<int, string> data, bool primeiraLinhaEmBranco = false, bool mostraCheckBox = false)
		{
			MontaComboBoxAttibuteStyleClear(ComboBox);
			ComboBox.DataValueField = "Key";
			ComboBox.DataTextField = "Value";
			ComboBox.DataSource = data;
			ComboBox.DataBind();
			MontaComboBoxAttibuteStyle(ComboBox, primeiraLinhaEmBranco, mostraCheckBox);
		}
		/// <summary>
		/// Unlike the other binders, this one does not clear first; the lambda overload below
		/// clears before calling it.
		/// </summary>
		public static void MontaComboBox<T>(this RadComboBox ComboBox, List<T> data, bool primeiraLinhaEmBranco = false, string dataValueField = "Cod", string dataTextField = "Descricao", bool mostraCheckBox = false)
		{
			ComboBox.DataValueField = dataValueField;
			ComboBox.DataTextField = dataTextField;
			ComboBox.DataSource = data;
			ComboBox.DataBind();
			MontaComboBoxAttibuteStyle(ComboBox, primeiraLinhaEmBranco, mostraCheckBox);
		}
		/// <summary>
		/// Binds a list of any type (also anonymous), value and text fields picked by lambda.
		/// </summary>
		public static void MontaComboBox<T>(this RadComboBox ComboBox, List<T> data, System.Linq.Expressions.Expression<Func<T, object>> dataValueField, System.Linq.Expressions.Expression<Func<T, object>> dataTextField, bool primeiraLinhaEmBranco = false, bool mostraCheckBox = false)
		{
			MontaComboBoxAttibuteStyleClear(ComboBox);
			// ReflectionHelper turns each lambda into the field name string that the string-based
			// overload binds by.
			MontaComboBox(ComboBox, data, primeiraLinhaEmBranco, ReflectionHelper.RecuperaNomeDaPropriedade(dataValueField), ReflectionHelper.RecuperaNomeDaPropriedade(dataTextField), mostraCheckBox);
		}
		public static void MontaComboBoxWebService(this RadComboBox comboBox, string method, string path, string tabela = "")
		{
			comboBox.WebServiceSettings.Method = method;
			comboBox.WebServiceSettings.Path = path;
			// The Tabela attribute is added only for a non-empty table name.
			if (!string.IsNullOrEmpty(tabela))
				comboBox.Attributes.Add("Tabela", tabela);
			MontaComboBoxAttributeStyleWebService(comboBox);
		}

		public static void MontaComboBoxNumeroBanco(RadComboBox ComboBox)
		{
			IDictionary<string, string> data = new Dictionary<string, string>();
			// Reads every public static field of NumeroBanco; its first Banco attribute gives the
			// number as the value and the description as the text. A field without that attribute
			// makes custom[0] throw, and two fields with the same number make Add throw.
			foreach (var fieldInfo in typeof(BancoHelper.NumeroBanco).GetFields(System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.GetField))
			{
				var custom = fieldInfo.GetCustomAttributes(typeof(BancoHelper.Banco), true);
				data.Add(((BancoHelper.Banco)custom[0]).Numero, ((BancoHelper.Banco)custom[0]).Descricao);
			}
			MontaComboBox(ComboBox, data, true, false);
		}
		public static void MontaComboBoxModelosNotaFiscal(RadComboBox ComboBox, bool Branco)
		{
			// Keys are fiscal model codes that mix digits and letters ("1B", "2D", "NFS"), so they
			// are kept as strings.
			IDictionary<string, string> data = new Dictionary<string, string>();
			data.Add("01", "01 - Nota Fiscal");
			data.Add("1B", "1B - Nota Fiscal Avulsa");
			data.Add("02", "02 - Nota Fiscal de Venda a Consumidor");
			data.Add("2D", "2D - Cupom Fiscal");
			data.Add("2E", "2E - Cupom Fiscal Bilhete de Passagem");
			data.Add("04", "04 - Nota Fiscal de Produtor");
			data.Add("06", "06 - Nota Fiscal/Conta de Energia Elétrica");
			data.Add("07", "07 - Nota Fiscal de Serviço de Transporte");
			data.Add("08", "08 - Conhecimento de Transporte Rodoviário de Cargas");
			data.Add("8B", "8B - Conhecimento de Transporte de Cargas Avulso");
			data.Add("09", "09 - Conhecimento de Transporte Aquaviário de Cargas");
			data.Add("10", "10 - Conhecimento Aéreo");
			data.Add("11", "11 - Conhecimento de Transporte Ferroviário de Cargas");
			data.Add("13", "13 - Bilhete de Passagem Rodoviário");
			data.Add("14", "14 - Bilhete de Passagem Aquaviário");
			data.Add("15", "15 - Bilhete de Passagem e Nota de Bagagem");
			data.Add("16", "16 - Bilhete de Passagem  Ferroviário");
			data.Add("18", "18 - Resumo de Movimento Diário");
			data.Add("21", "21 - Nota Fiscal de Serviço de Comunicação");
			data.Add("22", "22 - Nota Fiscal de Serviço de Telecomunicação");
			data.Add("26", "26 - Conhecimento de Transporte Multimodal de Cargas");
			data.Add("27", "27 - Nota Fiscal de Transporte Ferroviário de Carga");
			data.Add("28", "28 - Nota Fiscal/Conta de Fornecimento de Gás Canalizado");
			data.Add("29", "29 - Nota Fiscal/Conta de Fornecimento de Água Canalizada");
			data.Add("55", "55 - Nota Fiscal Eletrônica (NF-e)");
			data.Add("57", "57 - Conhecimento de Transporte Eletrônico (CT-e)");
			data.Add("59", "59 - Cupom Fiscal Eletrônico (CF-e-SAT)");
			data.Add("60", "60 - Cupom Fiscal Eletrônico (CF-e-ECF)");
			data.Add("65", " 65- Nota Fiscal Eletrônica ao Consumidor Final (NFC-e)");
			data.Add("NFS", "NFS - Nota Fiscal de Serviço Municipal (NFS)");
			MontaComboBox(ComboBox, data, Branco, false);
		}
		public static Dictionary<int, string> RetornaCheckBoxMarcadosComboBoxDictionary(RadComboBox ComboBox)
		{
			Dictionary<int, string> DicRetorno = new Dictionary<int, string>();
			// Reads CheckedItems. Two checked items whose values convert to the same int make
			// Dictionary.Add throw.
			foreach (RadComboBoxItem rcbItem in ComboBox.CheckedItems)
			{
				DicRetorno.Add(Evvavex.Util.ConversorHelper.Int(rcbItem.Value), rcbItem.Text);
			}
			return DicRetorno;
		}
		public static Dictionary<string, string> RetornaCheckBoxMarcadosComboBoxDictionaryString(RadComboBox ComboBox)
		{
			Dictionary<string, string> DicRetorno = new Dictionary<string, string>();
			// Turns off automatic load-on-demand on the control as a side effect, before reading
			// the checked items.
			ComboBox.EnableAutomaticLoadOnDemand = false;
			foreach (Telerik.Web.UI.RadComboBoxItem rcbItem in ComboBox.CheckedItems)
			{
				DicRetorno.Add(rcbItem.Value, rcbItem.Text);
			}
			return DicRetorno;
		}
		public static Dictionary<int, string> RetornaCheckBoxMarcadosTreeViewComboBoxDictionary(RadComboBox ComboBox, string TreeViewName)
		{
			Dictionary<int, string> DicRetorno = new Dictionary<int, string>();
			// Only the first item's tree is read, because the loop returns after its first pass. A
			// combo with no items returns an empty dictionary.
			foreach (RadComboBoxItem rcbItem in ComboBox.Items)
			{
				RadTreeView Tv = (RadTreeView)rcbItem.FindControl(TreeViewName);
				foreach (RadTreeNode Tn in Tv.CheckedNodes)
				{
					// The node valued selectallnode is skipped, so it never appears in the result.
					if (Tn.Value != "selectallnode")
					{
						DicRetorno.Add(Evvavex.Util.ConversorHelper.Int(Tn.Value), Tn.Text);
					}
				}
				return DicRetorno;
			}
			return DicRetorno;
		}
		public static Dictionary<string, string> RetornaCheckBoxMarcadosTreeViewComboBoxDictionaryString(RadComboBox ComboBox, string TreeViewName)
		{
			Dictionary<string, string> DicRetorno = new Dictionary<string, string>();
			foreach (RadComboBoxItem rcbItem in ComboBox.Items)
			{
				// Same first-item-only read as the int version, with values kept as strings. A
				// repeated value makes Add throw.
				RadTreeView Tv = (RadTreeView)rcbItem.FindControl(TreeViewName);
				foreach (RadTreeNode Tn in Tv.CheckedNodes)
				{
					if (Tn.Value != "selectallnode")
					{
						DicRetorno.Add(Tn.Value, Tn.Text);
					}
				}
				return DicRetorno;
			}
			return DicRetorno;
		}
		public static List<int> RetornaCheckBoxMarcadosComboBox(RadComboBox ComboBox)
		{
			List<int> ListResult = new List<int>();
			// One int per checked item, in CheckedItems order; duplicate values are kept.
			foreach (RadComboBoxItem rcbItem in ComboBox.CheckedItems)
			{
				ListResult.Add(Evvavex.Util.ConversorHelper.Int(rcbItem.Value));
			}
			return ListResult;
		}
		public static List<string> RetornaCheckBoxMarcadosComboBoxString(RadComboBox ComboBox, bool RetornaDescricao = false)
		{
			List<string> ListResult = new List<string>();
			foreach (RadComboBoxItem rcbItem in ComboBox.CheckedItems)
			{
				// RetornaDescricao switches the result from item values to item texts.
				if (!RetornaDescricao)
					ListResult.Add(rcbItem.Value);
				else
					ListResult.Add(rcbItem.Text);
			}
			return ListResult;
		}
		public static List<int> RetornaCheckBoxMarcadosTreeViewComboBox(RadComboBox ComboBox, string TreeViewName)
		{
			List<int> ListResult = new List<int>();
			foreach (RadComboBoxItem rcbItem in ComboBox.Items)
			{
				// As in the dictionary versions, only the first item's tree is read before
				// returning.
				RadTreeView Tv = (RadTreeView)rcbItem.FindControl(TreeViewName);
				foreach (RadTreeNode Tn in Tv.CheckedNodes)
				{
					if (Tn.Value != "selectallnode")
					{
						ListResult.Add(Evvavex.Util.ConversorHelper.Int(Tn.Value));
					}
				}
				return ListResult;
			}
			return ListResult;
		}
		public static List<string> RetornaCheckBoxMarcadosTreeViewComboBoxString(RadComboBox ComboBox, string TreeViewName, bool RetornaDescricao = false)
		{
			List<string> ListResult = new List<string>();
			foreach (RadComboBoxItem rcbItem in ComboBox.Items)
			{
				RadTreeView Tv = (RadTreeView)rcbItem.FindControl(TreeViewName);
				foreach (RadTreeNode Tn in Tv.CheckedNodes)
				{
					if (Tn.Value != "selectallnode")
					{
						if (!RetornaDescricao)
							ListResult.Add(Tn.Value);
						else
							ListResult.Add(Tn.Text);
					}
				}
				return ListResult;
			}
			return ListResult;

		}
	}
}
