/*
 * Checks four fiscal behaviours one at a time: how a credit balance record derives its year-month
 * and its balance, that a credit adjustment with no value fails validation, how a sale item rounds
 * its unit value and its two totals, and which denomination each fiscal printer document type
 * gets. Only the adjustment test opens a context, and it needs no server.
 */
using System;
using Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// A PIS/COFINS credit balance carried from one period to the next, a sale item's value as
    /// the tax calculation takes it, and the denomination a fiscal printer's document is sent with.
    /// </summary>
    public class FiscalTests
    {
        [Fact]
        public void SaldoDeCreditoEhOCreditoMenosOUsadoSalvoSaldoGravado()
        {
            // "032024" is month then year, so AnoMes reads 202403. With no balance stored, the
            // balance is credit minus used: 500 - 120 = 380.
            var saldo = new MV_SaldosCreditos { AnoMesTela = "032024", ValorCredito = 500m, ValorCreditoUsado = 120m };

            Assert.Equal(202403, saldo.AnoMes);
            Assert.Equal(380m, saldo.ValorSaldoCredito);

            // A balance that has been set is returned as set, not worked out again from the credit
            // and the used credit.
            saldo.ValorSaldoCredito = 200m;
            Assert.Equal(200m, saldo.ValorSaldoCredito);
        }

        [Fact]
        public void AjusteDeCreditoSemValorNaoEhAceito()
        {
            // The adjustment has its codes, period and reference date but no value, so the failure
            // expected is the missing value message.
            var ajuste = new TAB_EFDContribuicoesM110M510 { Cod = 3, CodEmpresasMatriz = 1, AnoMes = 202403, CodigoCredito = 101, CodigoAjuste = "01", DataReferencia = new DateTime(2024, 3, 31) };

            using (var db = ContextoSemServidor.Abrir())
            {
                // Validation on update reports the broken rule by throwing a
                // RegraDeNegocioException.
                var erro = Assert.Throws<RegraDeNegocioException>(() => ajuste.Validar(TipoDeValidacao.AoAtualizar, db));
                Assert.Equal("Valor do Ajuste não informado.", erro.Message);
            }
        }

        [Fact]
        public void ItemDeVendaArredondaOUnitarioEmOitoCasas()
        {
            // 1.123456789 is kept as 1.12345679 at eight places. The total is 3 × 1.12345679 =
            // 3.37037037, and the original total is 3 × 1.123456 = 3.370368, which comes to 3.37
            // at two places.
            var item = new ItemVenda { QuantidadeLiquida = 3m, ValorUnitario = 1.123456789m, ValorUnitarioOriginal = 1.123456m };

            Assert.Equal(1.12345679m, item.ValorUnitario);
            Assert.Equal(3.37037037m, item.ValorTotal);
            Assert.Equal(3.37m, item.ValorTotalOriginal);
        }

        [Fact]
        public void DocumentoDoEcfEnviadoComADenominacaoDoSeuTipo()
        {
            // Document types 9, 10, 11 and 12 map to RG, LX, RZ and MF in that order.
            Assert.Equal("RG", new RegistroR06 { CodECFTipoDocumento = 9 }.Denominacao);
            Assert.Equal("LX", new RegistroR06 { CodECFTipoDocumento = 10 }.Denominacao);
            Assert.Equal("RZ", new RegistroR06 { CodECFTipoDocumento = 11 }.Denominacao);
            Assert.Equal("MF", new RegistroR06 { CodECFTipoDocumento = 12 }.Denominacao);
        }
    }
}
