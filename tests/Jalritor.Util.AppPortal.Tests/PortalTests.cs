/*
 * Checks the license check and the crop lookup of the portal clients against ServidorLocal, either
 * on the portal's default port or with nothing listening there.
 */
using System;
using Jalritor.Util.API.Tests;
using Jalritor.Util.AppPortal.Agrotoxico;
using Xunit;

namespace Jalritor.Util.AppPortal.Tests
{
    /// <summary>
    /// The portal clients go to the portal address of the settings, by default 127.0.0.1:8095, where
    /// these tests put a local server (or none).
    /// </summary>
    public class PortalTests
    {
        /// <summary>
        /// This must match the port in the default portal address, because the clients do not take
        /// an address from the test.
        /// </summary>
        private const int PortaPortal = 8095;

        [Fact]
        public void Verificar_PortalError_AlwaysThrows()
        {
            using (var portal = new ServidorLocal(200, "{\"Erro\":\"Licença bloqueada\"}", PortaPortal))
            {
                // An Erro field in the portal's answer becomes the exception message, even with
                // status 200.
                var ex = Assert.Throws<Exception>(() => new VerificaLicenca().Verificar(DateTime.Now, 7, Aplicativo._ERP, "SERIAL", "15.0", 10));

                Assert.Equal("Licença bloqueada", ex.Message);
                Assert.Equal("/api/Licenca", portal.Path);
                Assert.StartsWith("Basic ", portal.Headers["Authorization"]);
            }
        }

        [Fact]
        public void Verificar_PortalUnreachable_GraceOfFiveDaysOnly()
        {
            // No server is listening on the port, so the portal cannot be reached. A date 4 days
            // back still passes with an empty result, while a date 6 days back throws.
            Assert.Equal(string.Empty, new VerificaLicenca().Verificar(DateTime.Now.AddDays(-4), 7, Aplicativo._ERP, "SERIAL", "15.0", 10));

            Assert.Throws<Exception>(() => new VerificaLicenca().Verificar(DateTime.Now.AddDays(-6), 7, Aplicativo._ERP, "SERIAL", "15.0", 10));
        }

        [Fact]
        public void Culturas_Buscar_ReadsTheCropFromThePortal()
        {
            using (var portal = new ServidorLocal(200, "[{\"Cod\":5,\"Descricao\":\"Soja\"}]", PortaPortal))
            {
                // The code 5 ends the request path, and the list that comes back supplies the
                // description.
                var cultura = new Culturas().Buscar(5);

                Assert.Equal("Soja", cultura.Descricao);
                Assert.Equal("/api/Agrotoxicos/Cultura/5", portal.Path);
            }
        }
    }
}
