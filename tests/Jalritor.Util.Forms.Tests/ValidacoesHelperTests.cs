/*
 * Checks which keys ValidaCampo rejects for each field type. Each check passes a key press for a
 * text box and reads Handled, which is true when the key is refused.
 */
using System.Windows.Forms;
using Jalritor.Util.Forms;
using Xunit;

namespace Jalritor.Util.Forms.Tests
{
    public class ValidacoesHelperTests
    {
        private static bool Rejeita(TextBox campo, char tecla, TipoDeCampo tipo)
        {
            var e = new KeyPressEventArgs(tecla);
            ValidacoesHelper.ValidaCampo(campo, e, tipo);
            return e.Handled;
        }

        [Fact]
        public void CampoDecimalAceitaSoAsCasasDoTipo()
        {
            // With the caret at the end of "12,3", a fourth digit makes two decimals, which
            // Decimal2 allows and Decimal1 refuses. A second comma and a letter are both refused.
            var campo = new TextBox { Text = "12,3" };
            campo.SelectionStart = campo.Text.Length;

            Assert.False(Rejeita(campo, '4', TipoDeCampo.Decimal2));
            Assert.True(Rejeita(campo, '4', TipoDeCampo.Decimal1));
            Assert.True(Rejeita(campo, ',', TipoDeCampo.Decimal));
            Assert.True(Rejeita(campo, 'a', TipoDeCampo.Decimal));
        }

        [Fact]
        public void CampoInteiroAceitaSoDigitos()
        {
            var campo = new TextBox();

            Assert.False(Rejeita(campo, '7', TipoDeCampo.Inteiro));
            Assert.True(Rejeita(campo, ',', TipoDeCampo.Inteiro));
            // The Vazio type accepts a comma that Inteiro refuses.
            Assert.False(Rejeita(campo, ',', TipoDeCampo.Vazio));
        }
    }
}
