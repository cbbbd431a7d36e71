/*
 * Fills RadioButtonList controls from enums, dictionaries, DataTables and lists, and selects or
 * reads a chosen value. Most loaders bind first and then select the first item when data exists.
 * The list loader at the end leaves selection unchanged. The enum loaders get value and label
 * pairs from EnumHelper and bind the key as the value and the text as the label. MostraRadio and
 * RetornaValor work on a list that one of these loaders has already filled.
 */
using Jalritor.Util.Mensagens;
using Telerik.Web.UI;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Jalritor.Util.UI
{
    /// <summary>
    /// Classe para carregar dados salvo no enumerado
    /// </summary>
    public static class RadioButtonHelper
    {
        /// <summary>
        /// Carrega o DataSource usando o Enum
        /// </summary>
        public static void CarregaDados<T>(RadioButtonList radioButtonList, bool gerarToolTipInformacaoAdicionalEnumerado = false) where T : Enum
        {
            IDictionary<int, string> dados = EnumHelper.RetornaListaDoEnumeradoValores<T>(true);

            radioButtonList.DataSource = dados;
            radioButtonList.DataTextField = "Value";
            radioButtonList.DataValueField = "Key";
            radioButtonList.DataBind();

            if (dados != null)
            {
                if (dados.Count > 0)
                {
                    radioButtonList.SelectedIndex = 0;

                    if (gerarToolTipInformacaoAdicionalEnumerado)
                    {
                        // The item values are the dictionary keys, so they are numeric strings,
                        // and Enum.Parse accepts those. A value of "2" yields the member whose
                        // value is 2.
                        foreach (ListItem item in radioButtonList.Items)
                        {
                            var enumerado = (T)Enum.Parse(typeof(T), item.Value);
                            string atributoInformacao = InformacaoAdicionalAttribute.ObterInformacaoAdicional(enumerado);
                            // The data-tooltip attribute is added only to items whose enum member
                            // has non-empty extra information; the other items get no such
                            // attribute.
                            if (String.IsNullOrEmpty(atributoInformacao) == false)
                            {
                                item.Attributes["data-tooltip"] = atributoInformacao;
                            }
                        }
                    }
                }
            }
        }

        public static void CarregaDados<T>(RadioButtonList radioButtonList, List<T> itensRemover) where T : Enum
        {
            IDictionary<int, string> dados = EnumHelper.RetornaListaDoEnumeradoValores<T>(true);

            // Each item to remove is boxed and unboxed as int, which requires an enum whose
            // underlying type is int; other underlying types throw InvalidCastException. A null
            // list keeps every entry. For A=1, B=2, C=3 and a removal list of [B], keys 1 and 3
            // remain.
            dados = dados.Where(x => itensRemover == null || !itensRemover.Select(y => (int)(object)y).Contains(x.Key))
                .ToDictionary(y => y.Key, y => y.Value);

            radioButtonList.DataSource = dados;
            radioButtonList.DataTextField = "Value";
            radioButtonList.DataValueField = "Key";
            radioButtonList.DataBind();

            if (dados != null)
                if (dados.Count > 0)
                    radioButtonList.SelectedIndex = 0;
        }

        public static void CarregaDados(RadioButtonList radioButtonList, IDictionary<string, String> data)
        {
            radioButtonList.DataValueField = "Key";
            radioButtonList.DataTextField = "Value";
            radioButtonList.DataSource = data;
            radioButtonList.DataBind();

            if (data != null)
                if (data.Count > 0)
                    radioButtonList.SelectedIndex = 0;
        }

        public static void CarregaDados(RadioButtonList radioButtonList, IDictionary<int, String> data)
        {
            radioButtonList.DataValueField = "Key";
            radioButtonList.DataTextField = "Value";
            radioButtonList.DataSource = data;
            radioButtonList.DataBind();

            if (data != null)
                if (data.Count > 0)
                    radioButtonList.SelectedIndex = 0;
        }

        public static void CarregaDados(RadioButtonList radioButtonList, DataTable data, String dataValueField = "Cod", String dataTextField = "Descricao")
        {
            radioButtonList.DataValueField = dataValueField;
            radioButtonList.DataTextField = dataTextField;
            radioButtonList.DataSource = data;
            radioButtonList.DataBind();

            if (data != null)
                if (data.Rows.Count > 0)
                    radioButtonList.SelectedIndex = 0;
        }

        public static void MostraRadio(RadioButtonList radioButtonList, String valor)
        {
            int i = 0;
            int j = 0;

            // The comparison is an exact, case-sensitive string match. When no item matches, j
            // stays 0, so the first item is selected.
            for (i = 0; i < radioButtonList.Items.Count; i++)
            {
                if (radioButtonList.Items[i].Value == valor)
                {
                    j = i;
                    break;
                }
            }
            radioButtonList.ClearSelection();
            radioButtonList.SelectedIndex = j;
        }

        public static String RetornaValor<T>(RadioButtonList radioButtonList) where T : struct, Enum
        {
            // SelectedItem is null when nothing is selected, so this expects a selection to exist.
            // The selected value goes through the enum and back to its id in string form.
            T objeto = EnumHelper.RetornaEnum<T>(radioButtonList.SelectedItem.Value);
            return EnumHelper.RetornaIdDoEnumerado(objeto).ToString();
        }

        /// <summary>
        /// Unlike the other loaders, this one does not select the first item after binding.
        /// </summary>
        public static void CarregaDados<T>(RadioButtonList radioButtonList, List<T> data, String dataValueField = "Cod", String dataTextField = "Descricao")
        {
            radioButtonList.DataValueField = dataValueField;
            radioButtonList.DataTextField = dataTextField;
            radioButtonList.DataSource = data;
            radioButtonList.DataBind();
        }

    }
}
