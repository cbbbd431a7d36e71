/*
 * Tests the scale reading of SaturnoSmart. It sends a GET to /api/peso and returns the peso field,
 * and an error status is raised with the body text in its message.
 */
using System;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class SaturnoSmartTests
    {
        [Fact]
        public void RetornaPeso_ReadsTheScaleTotal()
        {
            // Only peso makes the result; x and y are extra fields in the reply.
            using (var servidor = new ServidorLocal(200, "{\"peso\":1250,\"x\":3,\"y\":4}"))
            {
                var peso = new SaturnoSmart.SaturnoSmart(servidor.Url.TrimEnd('/')).RetornaPeso();

                Assert.Equal(1250, peso);
                Assert.Equal("/api/peso", servidor.Requisicoes[0].Caminho);
            }
        }

        [Fact]
        public void RetornaPeso_ScaleError_IsRaised()
        {
            using (var servidor = new ServidorLocal(500, "balança desconectada"))
            {
                // ThrowsAny accepts any exception type, since the test fixes only the message.
                var ex = Assert.ThrowsAny<Exception>(() => new SaturnoSmart.SaturnoSmart(servidor.Url.TrimEnd('/')).RetornaPeso());

                Assert.Contains("balança desconectada", ex.Message);
            }
        }
    }
}
