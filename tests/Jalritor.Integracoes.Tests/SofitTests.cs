/*
 * Tests that Sofit.IntegrarProduto throws when the service rejects a product with only a message.
 * The private baseUrl field is set by reflection to the ServidorLocal address, and the exception
 * joins that message with the product's Cod.
 */
using System;
using System.Reflection;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class SofitTests
    {
        [Fact]
        public void IntegrarProduto_ARejectionWithoutAnErrorsList_Throws()
        {
            using (var servidor = new ServidorLocal(400, "{\"statusCode\":400,\"message\":\"Campo name obrigatorio\"}"))
            {
                var sofit = new Sofit.Sofit("usuario", "senha", "token-1", 0);
                // The trailing slash is cut because the client's paths, such as /api/v1/..., start
                // with one.
                typeof(Sofit.Sofit).GetField("baseUrl", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(sofit, servidor.Url.TrimEnd('/'));

                var ex = Assert.Throws<Exception>(() => sofit.IntegrarProduto(new Sofit.Entidades.Produto { Cod = 9, Descricao = "Filtro" }));

                Assert.Equal("Campo name obrigatorio Cod:9", ex.Message);
                Assert.Equal("/api/v1/integrations/upsert/item", Assert.Single(servidor.Requisicoes).Caminho);
            }
        }
    }
}
