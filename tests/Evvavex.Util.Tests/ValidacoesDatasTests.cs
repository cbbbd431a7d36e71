/*
 * Checks CPF and CNPJ check digits, detection of data-changing SQL, and date arithmetic in
 * DateHelper.
 */
using System;
using Evvavex.Util;
using Xunit;

namespace Evvavex.Util.Tests
{
    public class ValidacoesDatasTests
    {
        [Fact]
        public void DigitosVerificadores()
        {
            Assert.Equal("", ValidacoesHelper.ValidaCPF("123.456.789-09"));
            Assert.NotEqual("", ValidacoesHelper.ValidaCPF("123.456.789-08"));
            Assert.Equal("", ValidacoesHelper.ValidaCNPJ("11.222.333/0001-81"));
            Assert.NotEqual("", ValidacoesHelper.ValidaCNPJ("11.111.111/1111-11"));
        }

        [Fact]
        public void ConsultaDoUsuarioNaoAltera()
        {
            Assert.True(ValidacoesHelper.ValidaOperacoesSQL("select 1; delete from TAB_Clientes"));
            // DataUpdate holds "update" only inside a column name, so it is not flagged, while the
            // delete after the semicolon is.
            Assert.False(ValidacoesHelper.ValidaOperacoesSQL("select DataUpdate from TAB_Clientes"));
        }

        [Fact]
        public void DiasUteisEmCorridos()
        {
            var sexta = new DateTime(2024, 3, 8);
            // 8 March 2024 is a Friday, and one working day later is Monday, 3 calendar days on.
            // From Saturday, with the count omitted, Monday is 2 days on.
            Assert.Equal(3, DateHelper.DiasCorridos(sexta, 1));
            Assert.Equal(2, DateHelper.DiasCorridos(sexta.AddDays(1)));
            // 2024 is a leap year, so February ends on the 29th.
            Assert.Equal(new DateTime(2024, 2, 29), DateHelper.UltimoDiaMes(new DateTime(2024, 2, 10)));
        }

        [Fact]
        public void DiferencaEntreDatas()
        {
            var inicio = new DateTime(2024, 12, 31, 12, 0, 0);
            // 36 hours count as 1 whole day. 31 December to 1 January counts as 1 month because
            // the month changes. Minus 150 seconds gives -2 minutes, truncating -2.5 toward zero.
            Assert.Equal(1, DateHelper.DateDiff(DateHelper.DateInterval.Day, inicio, inicio.AddHours(36)));
            Assert.Equal(1, DateHelper.DateDiff(DateHelper.DateInterval.Month, inicio, new DateTime(2025, 1, 1)));
            Assert.Equal(-2, DateHelper.DateDiff(DateHelper.DateInterval.Minute, inicio, inicio.AddSeconds(-150)));
        }
    }
}
