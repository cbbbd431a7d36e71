/*
 * Checks ConversorHelper's conversion of Brazilian-format text, its fallbacks and rounding, its
 * number-to-words output, and the extension methods that wrap the same conversions.
 */
using System;
using Evvavex.Util;
using Xunit;

namespace Evvavex.Util.Tests
{
    public class ConversorHelperTests
    {
        [Fact]
        public void LeTextoNoFormatoBrasileiro()
        {
            // A dot groups thousands and a comma marks decimals; Decimal_SeparadorPonto reads a
            // dot as the decimal mark instead.
            Assert.Equal(1234.56m, ConversorHelper.Decimal("1.234,56"));
            Assert.Equal(7, ConversorHelper.Int("007"));
            Assert.Equal(new DateTime(2024, 12, 31, 14, 30, 0), ConversorHelper.Date("31/12/2024 14:30"));
            Assert.Equal(1234.5m, ConversorHelper.Decimal_SeparadorPonto("1234.50"));
        }

        [Fact]
        public void ValorIlegivelDaZeroOuNulo()
        {
            Assert.Equal(0, ConversorHelper.Int("abc"));
            Assert.Equal(0m, ConversorHelper.Decimal(DBNull.Value));
            // Unreadable input yields zero, DateTime.MinValue for a date, or null from DateNull,
            // rather than an exception.
            Assert.Equal(DateTime.MinValue, ConversorHelper.Date("32/13/2024"));
            Assert.Null(ConversorHelper.DateNull(""));
        }

        [Fact]
        public void ArredondaMetadeParaCimaEABNTParaOPar()
        {
            Assert.Equal(4.01m, ConversorHelper.Round(4.005m, 2));
            // ABNT rounding of a trailing 5 goes to the even digit: 2.345 keeps the 4, and 2.355
            // turns the 5 into 6. Round, by contrast, takes 4.005 up to 4.01.
            Assert.Equal(2.34m, ConversorHelper.DecimalABNT(2.345m));
            Assert.Equal(2.36m, ConversorHelper.DecimalABNT(2.355m));
        }

        [Fact]
        public void EscreveValorPorExtenso()
        {
            // true adds the currency words reais and centavos.
            Assert.Equal("mil, duzentos e cinquenta reais e cinquenta centavos", ConversorHelper.ValorExtenso(1250.50m, true));
            Assert.Equal("dois mil e cem", ConversorHelper.ValorExtenso(2100m));
        }

        [Fact]
        public void ExtensoesUsamOsMesmosConversores()
        {
            Assert.Equal(12, "12".Int());
            Assert.Equal(1.5m, "1,5".Decimal());
            Assert.True("S".Bool());
            Assert.Equal(3.14m, 3.14159m.Round());
        }
    }
}
