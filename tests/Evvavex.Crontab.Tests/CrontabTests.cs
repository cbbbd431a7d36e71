/*
 * Checks the cron helpers: ValidaExpressaoCron accepts five- and six-field expressions and rejects
 * an out-of-range hour of 25 and null. DescricaoExpressao returns empty text for a three-field
 * expression.
 */
using Evvavex.Crontab;
using Xunit;

namespace Evvavex.Crontab.Tests
{
    public class CrontabTests
    {
        [Fact]
        public void ValidaExpressoesDeCincoESeisCampos()
        {
            Assert.True(ValidacoesHelper.ValidaExpressaoCron("0 8 * * 1-5"));
            Assert.True(ValidacoesHelper.ValidaExpressaoCron("30 0 8 * * *"));
            Assert.False(ValidacoesHelper.ValidaExpressaoCron("0 25 * * *"));
            Assert.False(ValidacoesHelper.ValidaExpressaoCron(null));
        }

        [Fact]
        public void DescreveAExpressaoOuDevolveVazio()
        {
            Assert.NotEqual(string.Empty, ExpressaoHelper.DescricaoExpressao("0 8 * * 1-5"));
            Assert.Equal(string.Empty, ExpressaoHelper.DescricaoExpressao("0 8 *"));
        }
    }
}
