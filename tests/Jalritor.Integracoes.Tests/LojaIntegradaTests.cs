/*
 * Tests the Loja Integrada path of ECommerces.IntegrarProduto against ServidorLocal, with the
 * reply chosen per request. A refused stock update surfaces as the product's MensagemErro. A
 * removal with no stored id first looks the product up, then sends a PUT to the id it found.
 */
using System;
using Jalritor.Integracoes.ECommerces.Entidades;
using TipoECommerce = Jalritor.Integracoes.ECommercesDelivery.Entidades.TipoECommerce;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class LojaIntegradaTests
    {
        [Fact]
        public void IntegrarProduto_RejectedStock_IsReportedOnTheProduct()
        {
            // Only stock paths get a 400 with an error text; every other path gets 200 and an
            // empty object.
            using (var servidor = new ServidorLocal((metodo, caminho) => caminho.StartsWith("/produto_estoque/")
                ? Tuple.Create(400, "{\"error\":\"Quantidade invalida\"}") : Tuple.Create(200, "{}")))
            {
                var loja = new ECommerces.ECommerces(new ECommerceConfiguracao { Tipo = TipoECommerce.LojaIntegrada, WebService = servidor.Url, ChaveAPILojaIntegrada = "chave", ChaveAplicacaoLojaIntegrada = "app", EnviarEstoqueProduto = true });

                var produto = loja.IntegrarProduto(new Produto { Cod = 7, CodigoProdutoIntegracao = "55", QuantidadeEstoque = -3 });

                // With a stored id of 55, the stock update is the first request.
                Assert.StartsWith("/produto_estoque/55", servidor.Requisicoes[0].Caminho);
                Assert.Equal("Quantidade invalida", produto.MensagemErro);
                Assert.Equal("55", produto.CodigoProdutoIntegracao);
            }
        }

        [Fact]
        public void IntegrarProduto_RemovalWithoutStoredId_RemovesTheProductFoundBySku()
        {
            // GETs answer a one-item list with id 88 and sku 7, which is the product's Cod; other
            // methods get that id back.
            using (var servidor = new ServidorLocal((metodo, caminho) => metodo == "GET"
                ? Tuple.Create(200, "{\"meta\":{\"limit\":10,\"offset\":0,\"total_count\":1},\"objects\":[{\"id\":88,\"sku\":\"7\",\"nome\":\"Caneca\"}]}")
                : Tuple.Create(200, "{\"id\":88}")))
            {
                var loja = new ECommerces.ECommerces(new ECommerceConfiguracao { Tipo = TipoECommerce.LojaIntegrada, WebService = servidor.Url, ChaveAPILojaIntegrada = "chave", ChaveAplicacaoLojaIntegrada = "app" });

                var produto = loja.IntegrarProduto(new Produto { Cod = 7, CodigoProdutoIntegracao = "", Nome = "Caneca", Excluir = true });

                // Request 0 is the GET lookup. The removal goes out as a PUT to the id found, and
                // the product comes back marked EXCLUIR in MensagemErro.
                Assert.Equal("PUT", servidor.Requisicoes[1].Metodo);
                Assert.StartsWith("/produto/88?", servidor.Requisicoes[1].Caminho);
                Assert.Equal("EXCLUIR", produto.MensagemErro);
            }
        }
    }
}
