/*
 * Filters keystrokes from a KeyPress handler. In integer fields only digits and backspace pass. In
 * decimal fields a key passes only if the text it would produce keeps at most one comma and no
 * more digits after it than the field type allows. A rejected key sets e.Handled, and an Enter key
 * also moves focus to the given next controls. The two shorter overloads wrap their argument in an
 * array and delegate to the array version.
 */
using System;
using System.Linq;
using System.Windows.Forms;

namespace Jalritor.Util.Forms
{
    public class ValidacoesHelper
    {
        public static void ValidaCampo(object sender, KeyPressEventArgs e, TipoDeCampo tipoDeCampo = TipoDeCampo.Vazio, char[] caracterPermitido = null)
        {
            ValidaCampo(sender, e, new Control(), tipoDeCampo, caracterPermitido);
        }

        public static void ValidaCampo(object sender, KeyPressEventArgs e, Control controlProximo, TipoDeCampo tipoDeCampo = TipoDeCampo.Vazio, char[] caracterPermitido = null)
        {
            ValidaCampo(sender, e, new Control[] { controlProximo }, tipoDeCampo, caracterPermitido);
        }

        public static void ValidaCampo(object sender, KeyPressEventArgs e, Control[] controlProximo, TipoDeCampo tipoDeCampo = TipoDeCampo.Vazio, char[] caracterPermitido = null)
        {
            // handled stays false unless a rule below rejects the key. validaCampo is cleared for
            // keys the caller explicitly allows.
            var handled = false;
            var validaCampo = true;

            #region Desconsidera caracter principal
            // A key listed in caracterPermitido skips the character-class test. In decimal fields
            // it still goes through the comma and decimal-place checks below.
            if (caracterPermitido != null)
            {
                if (caracterPermitido.Contains(e.KeyChar)) validaCampo = false;
            }
            #endregion

            switch (tipoDeCampo)
            {
                #region (int)TipoDeCampo.Inteiro
                case TipoDeCampo.Inteiro:
                    // (char)8 is backspace, kept so the user can delete. Any other non-digit is
                    // rejected.
                    if (!char.IsDigit(e.KeyChar) && e.KeyChar != (char)8 && validaCampo)
                    {
                        handled = true;
                    }
                break;
                #endregion

                #region (int)TipoDeCampo.Decimal
                case TipoDeCampo.Decimal0:
                case TipoDeCampo.Decimal1:
                case TipoDeCampo.Decimal2:
                case TipoDeCampo.Decimal3:
                case TipoDeCampo.Decimal4:
                case TipoDeCampo.Decimal5:
                case TipoDeCampo.Decimal6:
                case TipoDeCampo.Decimal7:
                case TipoDeCampo.Decimal8:
                case TipoDeCampo.Decimal9:
                case TipoDeCampo.Decimal10:
                    // The enum member's numeric value is used as the maximum count of digits after
                    // the comma.
                    int qtdCasasDepoisDaVirgula = (int)tipoDeCampo;
                    if (!char.IsDigit(e.KeyChar) && e.KeyChar != (char)8 && e.KeyChar != ',' && validaCampo)
                    {
                        handled = true;
                    }
                    else
                    {
                        var texto = string.Empty;
                        int selecaoStart = 0;

                        // Text and caret are read by exact type match against the three supported
                        // editors. For any other sender the text stays empty and the caret at 0,
                        // so only the key itself is checked.
                        if (sender.GetType() == typeof(RichTextBox))
                        {
                            RichTextBox box = (RichTextBox)sender;
                            texto = box.Text;
                            selecaoStart = box.SelectionStart;
                        }

                        if (sender.GetType() == typeof(TextBox))
                        {
                            TextBox box = (TextBox)sender;
                            texto = box.Text;
                            selecaoStart = box.SelectionStart;
                        }

                        if (sender.GetType() == typeof(DataGridViewTextBoxEditingControl))
                        {
                            DataGridViewTextBoxEditingControl columnDataGrid = (DataGridViewTextBoxEditingControl)sender;
                            texto = columnDataGrid.Text;
                            selecaoStart = columnDataGrid.SelectionStart;
                        }

                        // A second comma is rejected outright.
                        if (e.KeyChar == ',' && texto.Contains(','))
                        {
                            handled = true;
                        }
                        else
                        {
                            // Builds the text as it would read after the key is inserted at the
                            // caret. Any selection the key would replace is not taken into
                            // account.
                            var valorInicial = texto.Substring(0, selecaoStart);
                            var valorFinal = string.Empty;
                            if (texto.Length > selecaoStart)
                            {
                                valorFinal = texto.Substring(selecaoStart);
                            }
                            texto = String.Format("{0}{1}{2}", valorInicial, e.KeyChar, valorFinal);

                            // With a limit of 1: text "12,3", caret at 4 and key '4' give "12,34".
                            // The split yields "12" and "34", and 2 digits exceed 1, so the key is
                            // rejected. Backspace skips this check.
                            if (!string.IsNullOrEmpty(texto) && e.KeyChar != (char)8)
                            {
                                string[] checkVirgula = texto.Split(',');
                                if (checkVirgula.Count() > 1)
                                {
                                    if (checkVirgula.Count() > 2)
                                    {
                                        handled = true;
                                    }
                                    else
                                    {
                                        if (texto.Split(',')[1].Count() > qtdCasasDepoisDaVirgula)
                                        {
                                            handled = true;
                                        }
                                    }
                                }
                            }
                        }
                    }
                break;
                #endregion
            }
            e.Handled = handled;
            // (char)13 is Enter. This runs after e.Handled is set, so focus is passed to each
            // visible control in the array, in order, whether or not the key was accepted.
            if (e.KeyChar == (char)13)
            {
                if (controlProximo.Count() > 0)
                {
                    foreach (var item in controlProximo)
                    {
                        if (item.Visible)
                        {
                            SetaFocusHelper.Focus(item);
                        }
                    }
                }
            }
        }
    }
}
