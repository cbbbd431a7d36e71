/*
 * Checks FormatHelper output: Brazilian separators for display, plain separators for XML and
 * files, date and time patterns, and masks for CPF, CNPJ, phone numbers and minutes.
 */
using System;
using Evvavex.Util;
using Xunit;

namespace Evvavex.Util.Tests
{
    public class FormatHelperTests
    {
        [Fact]
        public void ValorComSeparadoresBrasileiros()
        {
            Assert.Equal("1.234,50", FormatHelper.Valor(1234.5m));
            // A maximum of 4 decimals rounds 1.23456 to 1,2346; the minimum of 2 is already met.
            Assert.Equal("1,2346", FormatHelper.Valor(1.23456m, 2, 4));
            // Text input is parsed first; 2,5 with no decimals rounds up to 3.
            Assert.Equal("3", FormatHelper.Valor("2,5", 0, 0));
        }

        [Fact]
        public void ValorParaXmlEArquivos()
        {
            Assert.Equal("1234.50", FormatHelper.ValorDecimalToString(1234.5m, 2, '.'));
            Assert.Equal("1234,50", FormatHelper.ValorDecimalToString(1234.5m, 2));
            // A '\0' separator writes no separator at all, leaving the digits 123450.
            Assert.Equal("123450", FormatHelper.ValorDecimalToString(1234.5m, 2, '\0'));
        }

        [Fact]
        public void DatasEHoras()
        {
            var data = new DateTime(2024, 3, 5, 9, 7, 3);
            Assert.Equal("05/03/2024", FormatHelper.Data(data));
            Assert.Equal("2024-03-05", FormatHelper.Data(data, FormatHelper.FormatData.yyyy_MM_dd));
            Assert.Equal("05/03/2024 09:07", FormatHelper.DataHora(data, FormatHelper.FormatHoraMinuto.HH_MM));
            Assert.Equal("09:07:03", FormatHelper.Hora(data, FormatHelper.FormatHoraMinuto.HoraLonga));
            // Null yields empty text.
            Assert.Equal("", FormatHelper.Data(null));
        }

        [Fact]
        public void Documentos()
        {
            Assert.Equal("123.456.789-09", FormatHelper.CPF_CNPJ("12345678909"));
            Assert.Equal("11.222.333/0001-81", FormatHelper.CPF_CNPJ("11222333000181"));
            Assert.Equal("(51) 99876-5432", FormatHelper.Telefone("51998765432"));
            // 90 minutes render as 01:30.
            Assert.Equal("01:30", FormatHelper.MinutosEmHoras(90));
        }
    }
}
