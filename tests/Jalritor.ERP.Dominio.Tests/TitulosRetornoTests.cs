using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// A bill paid, as the bank's payment return reports it: the occurrence codes decide whether
    /// it was paid, and what is left decides whether it must still be settled by hand.
    /// </summary>
    public class TitulosRetornoTests
    {
        [Fact]
        public void PagoPeloBancoSemSaldoNaoPedeNada()
        {
            var retorno = new MV_TitulosRetorno { NumeroBanco = 341, OcorrenciaCodigoMotivo = "00", ValorTitulo = 100m, ValorPago = 100m, ValorSaldo = 0m };

            Assert.True(retorno.TituloLiquidado);
            Assert.Equal(string.Empty, retorno.Status);
            Assert.StartsWith("00 - ", retorno.TipoRetornoDescricaoPrincipal);
        }

        [Fact]
        public void PagoEmParteFicaParaBaixaManual()
        {
            var retorno = new MV_TitulosRetorno { NumeroBanco = 341, OcorrenciaCodigoMotivo = "00", ValorTitulo = 100m, ValorPago = 60m, ValorSaldo = 40m };

            Assert.Equal("Baixar Manual", retorno.Status);
        }

        [Fact]
        public void OcorrenciaSemPagamentoNaoLiquida()
        {
            var retorno = new MV_TitulosRetorno { NumeroBanco = 341, OcorrenciaCodigoMotivo = "AE", ValorTitulo = 100m, ValorSaldo = 100m };

            Assert.False(retorno.TituloLiquidado);
            Assert.Equal(string.Empty, retorno.Status);
            Assert.StartsWith("AE - ", retorno.TipoRetornoDescricao);
        }
    }
}
