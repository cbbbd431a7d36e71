using System;
using Jalritor.Util.Financeiro;
using Xunit;

namespace Jalritor.Util.Tests
{
    public class FinanceiroTests
    {
        [Fact]
        public void CorrigeValor_LateTitleGetsMonthlyInterestProRata()
        {
            // 3% a month is 0.1% a day: 15 days late adds 1.5%, a whole 30-day month 3%.
            Assert.Equal(1015m, CorrigeValorHelper.CorrigeValor(1000m, new DateTime(2024, 1, 25), new DateTime(2024, 1, 10), 3m, 0m));
            Assert.Equal(1030m, CorrigeValorHelper.CorrigeValor(1000m, new DateTime(2024, 5, 10), new DateTime(2024, 4, 10), 3m, 0m));
        }
    }
}
