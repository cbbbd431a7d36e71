using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// A PIS/COFINS credit balance carried from one period to the next, and a sale item's value as
    /// the tax calculation takes it.
    /// </summary>
    public class FiscalTests
    {
        [Fact]
        public void SaldoDeCreditoEhOCreditoMenosOUsadoSalvoSaldoGravado()
        {
            var saldo = new MV_SaldosCreditos { AnoMesTela = "032024", ValorCredito = 500m, ValorCreditoUsado = 120m };

            Assert.Equal(202403, saldo.AnoMes);
            Assert.Equal(380m, saldo.ValorSaldoCredito);

            saldo.ValorSaldoCredito = 200m;
            Assert.Equal(200m, saldo.ValorSaldoCredito);
        }

        [Fact]
        public void ItemDeVendaArredondaOUnitarioEmOitoCasas()
        {
            var item = new ItemVenda { QuantidadeLiquida = 3m, ValorUnitario = 1.123456789m, ValorUnitarioOriginal = 1.123456m };

            Assert.Equal(1.12345679m, item.ValorUnitario);
            Assert.Equal(3.37037037m, item.ValorTotal);
            Assert.Equal(3.37m, item.ValorTotalOriginal);
        }
    }
}
