/*
 * Checks that a token made by GerarToken reads back to the same client code, login and password.
 * It also checks that a temporary token whose expiry time has already passed is refused with
 * AuthenticationException.
 */
using System;
using System.Security.Authentication;
using Xunit;

namespace Jalritor.Util.API.Tests
{
    public class TokenInternoTests
    {
        [Fact]
        public void ValidarToken_ReadsBackTheClientLoginAndPassword()
        {
            var token = new TokenInterno();

            var usuario = token.ValidarToken(token.GerarToken("ana", "s3nha", 42));

            Assert.Equal(42, usuario.CodigoCliente);
            Assert.Equal("ana", usuario.Login);
            Assert.Equal("s3nha", usuario.Senha);
        }

        [Fact]
        public void ValidarToken_ExpiredTemporaryToken_IsRefused()
        {
            var token = new TokenInterno();

            Assert.Throws<AuthenticationException>(() => token.ValidarToken(token.GerarTokenTemp("ana", "s3nha", DateTime.Now.AddMinutes(-5))));
        }
    }
}
