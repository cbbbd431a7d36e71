using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Data;
using Evvavex.Util;

namespace Jalritor.Util.UI
{    
    /// <summary>
    /// Typed overloads take the bound property names from lambda expressions, so a property rename
    /// is caught by the compiler rather than failing at bind time.
    /// </summary>
    public static class DropDownHelper<T> where T : IEntidade
    {
        public static void MontaCombo(System.Web.UI.WebControls.DropDownList Combo, List<T> data, System.Linq.Expressions.Expression<Func<T, object>> dataValueField, System.Linq.Expressions.Expression<Func<T, object>> dataTextField, bool primeiraLinhaEmBranco = false, bool selecionaSeApenasUmItemValido = false, bool selecionaPrimeiroItemValido = false)
        {          
           
            // With no data the selection is cleared before binding; MontaComboAttibute then adds
            // the blank row because the list is empty.
            if (data.Count == 0) Combo.SelectedIndex = -1;
            string nomePropriedadeChave = ReflectionHelper.RecuperaNomeDaPropriedade<T>(dataValueField);
            string nomePropriedadeValor = ReflectionHelper.RecuperaNomeDaPropriedade<T>(dataTextField);
            Combo.DataValueField = nomePropriedadeChave;
            Combo.DataTextField = nomePropriedadeValor;
            Combo.DataSource = data;
            Combo.DataBind();

            DropDownHelper.MontaComboAttibute(Combo, primeiraLinhaEmBranco, selecionaSeApenasUmItemValido, selecionaPrimeiroItemValido);
        }

        /// <summary>
        /// Same as the overload above, but for items whose static type is object; the expressions
        /// still name properties of T, so each item must expose them.
        /// </summary>
        public static void MontaCombo(System.Web.UI.WebControls.DropDownList Combo, List<object> data, System.Linq.Expressions.Expression<Func<T, object>> dataValueField, System.Linq.Expressions.Expression<Func<T, object>> dataTextField, bool primeiraLinhaEmBranco = false, bool selecionaSeApenasUmItemValido = false, bool selecionaPrimeiroItemValido = false)
        {
           
            if (data.Count == 0) Combo.SelectedIndex = -1;
            string nomePropriedadeChave = ReflectionHelper.RecuperaNomeDaPropriedade<T>(dataValueField);
            string nomePropriedadeValor = ReflectionHelper.RecuperaNomeDaPropriedade<T>(dataTextField);
            Combo.DataValueField = nomePropriedadeChave;
            Combo.DataTextField = nomePropriedadeValor;
            Combo.DataSource = data;
            Combo.DataBind();

            DropDownHelper.MontaComboAttibute(Combo, primeiraLinhaEmBranco, selecionaSeApenasUmItemValido, selecionaPrimeiroItemValido);
        }

    }

    public static class DropDownHelper
    {
        /// <summary>
        /// Atributo comum para todos os DropDowns
        /// </summary>
        /// <param name="Combo"></param>
        /// <param name="primeiraLinhaEmBranco">Quando 'true' sempre vai inserir uma nova linha em branco na primeira linha do DropDown</param>
        /// <param name="selecionaSeApenasUmItemValido">Se 'true' e DropDown possui a linha em branco e apenas um item, o DropDown já iniciará com este único item selecionado</param>
        /// <param name="selecionaPrimeiroItemValido">Se 'true' e DropDown possui a linha em branco e mais que um item, o DropDown já iniciará com o primeiro item após o item em branco selecionado</param>
        public static void MontaComboAttibute(System.Web.UI.WebControls.DropDownList Combo, bool primeiraLinhaEmBranco, bool selecionaSeApenasUmItemValido = false, bool selecionaPrimeiroItemValido = false)
        {
            // A blank item with value "0" is also added whenever the list is empty, so the combo
            // never renders without an item.
            if (primeiraLinhaEmBranco || Combo.Items.Count == 0)
                Combo.Items.Insert(0, new System.Web.UI.WebControls.ListItem("", "0"));
            
            //Seleciona o primeiro item válido ou o único item disponível, conforme os parâmetros
            if (primeiraLinhaEmBranco && ((selecionaPrimeiroItemValido && Combo.Items.Count >= 2) || (selecionaSeApenasUmItemValido && Combo.Items.Count == 2)))
                Combo.SelectedIndex = 1;
            else
                Combo.SelectedIndex = 0;
        }        

        /// <summary>
        /// Método responsável por mostrar o item correspondente a chave passada.
        /// </summary>
        /// <param name="Combo"></param>
        /// <param name="Valor"></param>
        public static void MostraCombo(System.Web.UI.WebControls.DropDownList Combo, string Valor)
        {
            // When no item has the value, index 0 is selected, usually the blank row, rather than
            // keeping the old selection.
            int SelecionaIndice = 0;
            int Indice = 0;
            for (SelecionaIndice = 0; SelecionaIndice < Combo.Items.Count; SelecionaIndice++)
            {
                if (Combo.Items[SelecionaIndice].Value == Valor)
                {
                    Indice = SelecionaIndice;
                    break;
                }
            }

            Combo.ClearSelection();
            Combo.SelectedIndex = Indice;
        }
        /// <summary>
        ///  Método responsável por mostrar o item correspondente a chave passada.
        /// </summary>
        /// <param name="Combo"></param>
        /// <param name="Valor"></param>
        public static void MostraCombo(System.Web.UI.WebControls.DropDownList Combo, int? Valor)
        {            
            int SelecionaIndice = 0;
            int Indice = 0;         
            for (SelecionaIndice = 0; SelecionaIndice < Combo.Items.Count; SelecionaIndice++)
            {
                // Item values are converted with ConversorHelper.Int before comparing, so the
                // result for values that are not numbers depends on that conversion.
                if (Evvavex.Util.ConversorHelper.Int(Combo.Items[SelecionaIndice].Value) == Valor)
                {
                    Indice = SelecionaIndice;
                    break;
                }
            }         

            Combo.ClearSelection();
            Combo.SelectedIndex = Indice;
        }

        /// <summary>
        /// Monta combos a partir de datatables
        /// </summary>
        /// <param name="Combo"></param>
        /// <param name="data"></param>
        /// <param name="primeiraLinhaEmBranco"></param>
        /// <param name="dataValueField"></param>
        /// <param name="dataTextField"></param>
        /// <param name="selecionaSeApenasUmItemValido"></param>
        /// <param name="selecionaPrimeiroItemValido"></param>
        public static void MontaCombo(System.Web.UI.WebControls.DropDownList Combo, DataTable data, bool primeiraLinhaEmBranco = false, string dataValueField = "Cod", string dataTextField = "Descricao", bool selecionaSeApenasUmItemValido = false, bool selecionaPrimeiroItemValido = false)
        {
            if (data.Rows.Count == 0) Combo.SelectedIndex = -1;
            Combo.DataValueField = dataValueField;
            Combo.DataTextField = dataTextField;
            Combo.DataSource = data;
            Combo.DataBind();
            DropDownHelper.MontaComboAttibute(Combo, primeiraLinhaEmBranco, selecionaSeApenasUmItemValido, selecionaPrimeiroItemValido);
        }
        /// <summary>
        /// Monta combos a partir de listagem tipos
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="Combo"></param>
        /// <param name="data"></param>
        /// <param name="primeiraLinhaEmBranco"></param>
        /// <param name="dataValueField"></param>
        /// <param name="dataTextField"></param>
        /// <param name="selecionaSeApenasUmItemValido"></param>
        /// <param name="selecionaPrimeiroItemValido"></param>
        public static void MontaCombo<T>(System.Web.UI.WebControls.DropDownList Combo, List<T> data, bool primeiraLinhaEmBranco = false, string dataValueField = "Cod", string dataTextField = "Descricao", bool selecionaSeApenasUmItemValido = false, bool selecionaPrimeiroItemValido = false)
        {
            if (data.Count == 0) Combo.SelectedIndex = -1;
            Combo.DataValueField = dataValueField;
            Combo.DataTextField = dataTextField;
            Combo.DataSource = data;
            Combo.DataBind();
            DropDownHelper.MontaComboAttibute(Combo, primeiraLinhaEmBranco, selecionaSeApenasUmItemValido, selecionaPrimeiroItemValido);
        }
        /// <summary>
        /// Monta combo a partir de um enumerado
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="Combo"></param>
        /// <param name="primeiraLinhaEmBranco"></param>
        public static void MontaCombo<T>(System.Web.UI.WebControls.DropDownList Combo, bool primeiraLinhaEmBranco = false, string dataValueField = "Key", string dataTextField = "Value", bool selecionaSeApenasUmItemValido = false, bool selecionaPrimeiroItemValido = false) where T : Enum
        {
            // Unlike MontaComboEnumerado, this path honours the auto-select flags through
            // MontaComboAttibute.
            Combo.DataSource = Evvavex.Util.EnumHelper.RetornaListaDoEnumeradoValores<T>(true);
            Combo.DataTextField = dataTextField;
            Combo.DataValueField = dataValueField;
            Combo.DataBind();
            MontaComboAttibute(Combo, primeiraLinhaEmBranco, selecionaSeApenasUmItemValido, selecionaPrimeiroItemValido);
        }

        /// <summary>
        /// Monta combo com base em um enumerado
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="Combo"></param>
        /// <param name="primeiraLinhaEmBranco"></param>
        public static void MontaComboEnumerado<T>(System.Web.UI.WebControls.DropDownList Combo, bool primeiraLinhaEmBranco = false) where T : Enum
        {
            Combo.DataSource = Evvavex.Util.EnumHelper.RetornaListaDoEnumeradoValores<T>(true);
            Combo.DataTextField = "Value";
            Combo.DataValueField = "Key";
            Combo.DataBind();
            MontaComboAttribute(Combo, primeiraLinhaEmBranco);
        }

        /// <summary>
        /// Monta combo com base em um enumerado, porém removendo alguns itens se especificado
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="Combo"></param>
        /// <param name="itensRemover"></param>
        /// <param name="primeiraLinhaEmBranco"></param>
        public static void MontaComboEnumerado<T>(System.Web.UI.WebControls.DropDownList Combo, List<T> itensRemover, bool primeiraLinhaEmBranco = false) where T : Enum
        {
            IDictionary<int, string> Dicionario = Evvavex.Util.EnumHelper.RetornaListaDoEnumeradoValores<T>(true);
            // Items are dropped by comparing their int value with the dictionary keys; a null
            // itensRemover removes nothing, because the comparison yields null, not true.
            Dicionario = Dicionario.Where(x => itensRemover?.Select(y => (int)(object)y).Contains(x.Key) != true).ToDictionary(x => x.Key, y => y.Value);

            if (Dicionario.Count == 0) Combo.SelectedIndex = -1;
            Combo.DataSource = Dicionario;
            Combo.DataTextField = "Value";
            Combo.DataValueField = "Key";
            Combo.DataBind();
            MontaComboAttribute(Combo, primeiraLinhaEmBranco);
        }
        /// <summary>
        /// Monta combo com base em um enumerado, porém removendo alguns itens se especificado
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="Combo"></param>
        /// <param name="itemRemover"></param>
        /// <param name="primeiraLinhaEmBranco"></param>
        public static void MontaComboEnumerado<T>(System.Web.UI.WebControls.DropDownList Combo, T itemRemover, bool primeiraLinhaEmBranco = false) where T : Enum
        {
            MontaComboEnumerado<T>(Combo, new List<T>() { itemRemover }, primeiraLinhaEmBranco);
        }

        /// <summary>
        /// Monta Combo a partir de um dicionário
        /// </summary>
        /// <param name="combo"></param>
        /// <param name="dicionario"></param>
        /// <param name="primeiraLinhaEmBranco"></param>
        public static void MontaComboDicionario(System.Web.UI.WebControls.DropDownList combo, IDictionary<int, string> dicionario, bool primeiraLinhaEmBranco = false)
        {
            // Existing items are cleared first, so a combo that has AppendDataBoundItems set does
            // not keep its old entries.
            combo.Items.Clear();
            combo.DataSource = dicionario;
            combo.DataTextField = "Value";
            combo.DataValueField = "Key";
            combo.DataBind();
            MontaComboAttribute(combo, primeiraLinhaEmBranco);
        }        

        /// <summary>
        /// Monta atributos comuns do DropDownlist
        /// </summary>
        /// <param name="Combo"></param>
        /// <param name="primeiraLinhaEmBranco"></param>
        private static void MontaComboAttribute(System.Web.UI.WebControls.DropDownList Combo, bool primeiraLinhaEmBranco)
        {
            if (primeiraLinhaEmBranco || Combo.Items.Count == 0)
                Combo.Items.Insert(0, new System.Web.UI.WebControls.ListItem("", "0"));
            Combo.SelectedIndex = 0;
        }

        /// <summary>
        /// Verifica se o dropdown possui mais que um item excluindo o primeiro item caso ele esteja em branco
        /// </summary>
        /// <param name="combo"></param>
        /// <returns></returns>
        public static bool DropDownPossuiMaisDeUmItem(System.Web.UI.WebControls.DropDownList combo)
        {
            Boolean temLinhaBranco = false;
            // A first item with an empty value or the value "0" counts as the blank row and is
            // excluded from the count.
            if (combo != null && combo.Items != null && combo.Items.Count > 0 && (String.IsNullOrEmpty(combo.Items[0].Value) || combo.Items[0].Value == "0"))
            {
                temLinhaBranco = true;
            }

            if (combo == null || combo.Items == null || combo.Items.Count == 0)
            {
                return false;
            }
            else if (combo.Items.Count - (temLinhaBranco ? 1 : 0) > 1)
            {
                return true;
            }
            return false;
        }
    }
}
