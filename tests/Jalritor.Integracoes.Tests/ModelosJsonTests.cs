/*
 * Checks two reading rules of JsonHelper on partner models: EAN codes stay whole strings, and
 * amounts keep exact cents.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.MercadoLivre.Model;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    /// <summary>
    /// Partners' JSON read into the models that carry it.
    /// </summary>
    public class ModelosJsonTests
    {
        [Fact]
        public void ProdutoDeliveryIntegrado_KeepsA13DigitEan()
        {
            // A bare number in the JSON must land in the string CodigoEan with all 13 digits.
            var dados = JsonHelper.DeserializeObject<ProdutoDeliveryIntegradoDados>("{\"Nome\":\"Pizza\",\"CodigoEan\":7891234567895}");
            // A quoted EAN keeps its two leading zeros.
            var produto = JsonHelper.DeserializeObject<ProdutoIntegrado>("{\"Nome\":\"Pizza\",\"CodigoEan\":\"0012345678905\"}");

            Assert.Equal("7891234567895", dados.CodigoEan);
            Assert.Equal("0012345678905", produto.CodigoEan);
        }

        [Fact]
        public void MercadoLivreAmounts_KeepEveryCent()
        {
            // Decimal targets keep 1234567.89 and 10.50 exactly.
            var valores = JsonHelper.DeserializeObject<Amounts>("{\"original\":1234567.89,\"refunded\":10.50}");

            Assert.Equal(1234567.89m, valores.original);
            Assert.Equal(10.50m, valores.refunded);
        }
    }
}
