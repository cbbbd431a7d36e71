/*
 * Checks two finance helpers: correcting an overdue amount with pro-rata monthly interest, and
 * splitting an amount into dated instalments from either a terms string or a count and a day step.
 */
using System;
using Jalritor.Util.Financeiro;
using Xunit;

namespace Jalritor.Util.Tests
{
    public class FinanceiroTests
    {
        /// <summary>
        /// In each call the later date comes first; the days between the two dates are what earn
        /// interest.
        /// </summary>
        [Fact]
        public void CorrigeValor_LateTitleGetsMonthlyInterestProRata()
        {
            // 3% a month is 0.1% a day: 15 days late adds 1.5%, a whole 30-day month 3%.
            Assert.Equal(1015m, CorrigeValorHelper.CorrigeValor(1000m, new DateTime(2024, 1, 25), new DateTime(2024, 1, 10), 3m, 0m));
            Assert.Equal(1030m, CorrigeValorHelper.CorrigeValor(1000m, new DateTime(2024, 5, 10), new DateTime(2024, 4, 10), 3m, 0m));
        }

        [Fact]
        public void GeraParcelas_SplitsTheValueWithTheRestInTheFirstAndStepsTheDates()
        {
            // Plain day addition from 31 Jan would give 1 Mar and 16 Mar. The expected 29 Feb and
            // 15 Mar are one calendar month on (clamped to the end of the leap-year February) and
            // then 15 days after that. A count of 0 leaves the number of instalments to the terms
            // string.
            var parcelas = ParcelasHelper.GeraParcelas(new DateTime(2024, 1, 31), 100m, 0, "30/45");

            Assert.Equal(2, parcelas.Count);
            Assert.Equal(50m, parcelas[0].Valor);
            Assert.Equal(new DateTime(2024, 2, 29), parcelas[0].Data);
            Assert.Equal(new DateTime(2024, 3, 15), parcelas[1].Data);

            // 100 over 3 is 33.33 with one cent left over, and that cent goes to the first
            // instalment.
            var tres = ParcelasHelper.GeraParcelas(new DateTime(2024, 1, 10), 100m, 3, 30);
            Assert.Equal(new[] { 33.34m, 33.33m, 33.33m }, tres.ConvertAll(p => p.Valor).ToArray());
            // Terms that are not in ascending order must throw exactly Exception.
            Assert.Throws<Exception>(() => ParcelasHelper.GeraParcelas(DateTime.Today, 100m, 0, "60/30"));
        }
    }
}
