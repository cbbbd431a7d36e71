using System;
using System.Web.UI.WebControls;

namespace Jalritor.Util.UI
{
    /// <summary>
    /// DropDownHelper's enum combo and selection, called on the combo itself.
    /// </summary>
    public static class DropDownListExtensions
    {
        /// <summary>
        /// Fills the combo from the enum T: each item's value and text are read from the
        /// propriedadeValor and propriedadeDescricao of the pairs (Key is the member's number, Value
        /// its text); the text is the member's Description when utilizaDescription is set, else its
        /// name. adicionaOption puts a blank first option ("0"), as primeiraLinhaEmBranco does.
        /// </summary>
        public static void MontaCombo<T>(this DropDownList combo, bool primeiraLinhaEmBranco = false, string propriedadeValor = "Key",
            string propriedadeDescricao = "Value", bool adicionaOption = false, bool utilizaDescription = true) where T : Enum
        {
            combo.DataSource = Evvavex.Util.EnumHelper.RetornaListaDoEnumeradoValores<T>(utilizaDescription);
            combo.DataValueField = propriedadeValor;
            combo.DataTextField = propriedadeDescricao;
            combo.DataBind();
            DropDownHelper.MontaComboAttibute(combo, primeiraLinhaEmBranco || adicionaOption);
        }

        public static void MostraCombo(this DropDownList combo, int? valor)
        {
            DropDownHelper.MostraCombo(combo, valor);
        }

        public static void MostraCombo(this DropDownList combo, string valor)
        {
            DropDownHelper.MostraCombo(combo, valor);
        }
    }
}
