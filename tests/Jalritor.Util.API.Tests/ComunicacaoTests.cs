/*
 * Checks Comunicacao against a local HTTP server that answers with a fixed status and body and
 * records each request. The tests cover the returned body, the path and query sent, and how query
 * values are escaped. They also check the Authorization and session headers of both constructor
 * forms, and how error statuses become RequestException. The last test covers falling back to a
 * second address when the first cannot be reached.
 */
using System.Collections.Generic;
using System.Net;
using Jalritor.Util.API.Exceptions;
using Xunit;

namespace Jalritor.Util.API.Tests
{
    public class ComunicacaoTests
    {
        [Fact]
        public void GetAsync_ReturnsTheBodyAndSendsTheQueryAndAuthorization()
        {
            using (var servidor = new ServidorLocal(200, "{\"ok\":true}"))
            {
                var retorno = new Comunicacao(servidor.Url, "api/produtos")
                    .asAuthenticationHeaderBaerer("abc")
                    .GetAsync(new Dictionary<string, object> { { "pagina", 2 } });

                Assert.Equal("{\"ok\":true}", retorno);
                // The dictionary becomes the query string, with the int 2 written out as text.
                Assert.Equal("/api/produtos?pagina=2", servidor.Path);
                Assert.Equal("Bearer abc", servidor.Headers["Authorization"]);
            }
        }

        [Fact]
        public void GetAsync_EscapesQueryValuesWithSpaceAmpersandHashAndPlus()
        {
            using (var servidor = new ServidorLocal(200, "[]"))
            {
                new Comunicacao(servidor.Url, "api/clientes")
                    .GetAsync(new Dictionary<string, object> { { "nome", "Silva & Filhos #2" }, { "fone", "+55 44" } });

                // Space becomes %20, & becomes %26, # becomes %23 and + becomes %2B, so none of
                // them splits or ends the query or is read as a space.
                Assert.Equal("/api/clientes?nome=Silva%20%26%20Filhos%20%232&fone=%2B55%2044", servidor.Path);
            }
        }

        [Fact]
        public void PostJsonAsync_ErrorStatus_ThrowsRequestExceptionWithBodyAndStatus()
        {
            using (var servidor = new ServidorLocal(400, "{\"erro\":\"campo invalido\"}"))
            {
                var ex = Assert.Throws<RequestException>(() => new Comunicacao(servidor.Url, "api/boletos").PostJsonAsync("{}"));

                Assert.Equal("{\"erro\":\"campo invalido\"}", ex.Message);
                // A 400 keeps the response body as the message and the status code on the
                // exception.
                Assert.Equal(HttpStatusCode.BadRequest, ex.StatusCode);
            }
        }

        [Fact]
        public void PostJsonAsync_ServiceUnavailable_ThrowsTheUnavailableMessage()
        {
            using (var servidor = new ServidorLocal(503, "down"))
            {
                var comunicacao = new Comunicacao(servidor.Url, "api/boletos");

                var ex = Assert.Throws<RequestException>(() => comunicacao.PostJsonAsync("{}"));

                // A 503 gives the fixed communication failure message instead of the body, and
                // leaves the status code null.
                Assert.Equal(comunicacao.MensagemFalhaComunicacao, ex.Message);
                Assert.Null(ex.StatusCode);
            }
        }

        [Fact]
        public void OlderForm_FiveArgumentsAndAuthenticarion_SendTokenSessionAndScheme()
        {
            using (var servidor = new ServidorLocal(200, "[]"))
            {
                // In the five-argument form, the third argument goes out as a Basic token and the
                // fourth as the session header.
                new Comunicacao(servidor.Url, "api/sigiimportacaoxml", "tok", "sessao1", "").GetAsync();
                Assert.Equal("Basic tok", servidor.Headers["Authorization"]);
                Assert.Equal("sessao1", servidor.Headers["session"]);

                new Comunicacao(servidor.Url, "api/sigiimportacaoxml", "").asAuthenticarionHeaderValue("Bearer", "t2").GetAsync();
                Assert.Equal("Bearer t2", servidor.Headers["Authorization"]);
            }
        }

        [Fact]
        public void PostJsonAsync_FallsBackToTheAlternativeUrl()
        {
            using (var servidor = new ServidorLocal(201, "criado"))
            {
                // Port 1 on the loopback address is expected to refuse the connection, so the
                // request must reach the server given as the third argument, carrying the same
                // body.
                var retorno = new Comunicacao("http://127.0.0.1:1/", "api/x", servidor.Url).PostJsonAsync("{\"a\":1}");

                Assert.Equal("criado", retorno);
                Assert.Equal("{\"a\":1}", servidor.Body);
            }
        }
    }
}
