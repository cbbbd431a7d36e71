/*
 * Tests KingSMS text sending against ServidorLocal, which records each request and answers with a
 * fixed status and body. An accepted send yields an empty string and a provider refusal yields a
 * message. An HTTP error or a blank token throws RegraDeNegocioException.
 */
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class KingSMSTests
    {
        private static Configuracao Configuracao(string url)
        {
            // TrimEnd drops the trailing slash of the ServidorLocal address, so paths such as
            // /api.php join it without a double slash.
            return new Configuracao { BaseURL = url.TrimEnd('/'), Usuario = "loja", Token = "tk1" };
        }

        private static ParametrosEnvioMensagem Mensagem()
        {
            return new ParametrosEnvioMensagem { TelefoneDestinatario = "(11) 98765-4321", ConteudoMensagem = "Pedido já saiu" };
        }

        [Fact]
        public void EnviarSMS_SendsTheQueryAndReturnsEmptyOnSuccess()
        {
            using (var servidor = new ServidorLocal(200, "{\"status\":\"success\"}"))
            {
                var retorno = new MensagemInstantanea.KingSMS.KingSMS(Configuracao(servidor.Url)).EnviarSMS(Mensagem());

                Assert.Equal(string.Empty, retorno);
                var caminho = servidor.Requisicoes[0].Caminho;
                Assert.StartsWith("/api.php?", caminho);
                Assert.Contains("acao=sendsms", caminho);
                Assert.Contains("login=loja", caminho);
                // The phone "(11) 98765-4321" reaches the query as its digits only, 11987654321.
                Assert.Contains("numero=11987654321", caminho);
                Assert.Contains("Pedido", caminho);
            }
        }

        [Fact]
        public void EnviarSMS_ProviderRefusal_ReturnsItsCause()
        {
            using (var servidor = new ServidorLocal(200, "{\"status\":\"error\",\"cause\":\"Saldo insuficiente\"}"))
            {
                var retorno = new MensagemInstantanea.KingSMS.KingSMS(Configuracao(servidor.Url)).EnviarSMS(Mensagem());

                // A 200 reply whose status is error is not thrown: its cause is appended to a
                // fixed prefix and returned.
                Assert.Equal("Ocorreu um erro no envio do SMS. Erro: Saldo insuficiente", retorno);
            }
        }

        [Fact]
        public void EnviarSMS_ErrorStatus_ThrowsBusinessException()
        {
            using (var servidor = new ServidorLocal(500, "falha interna"))
            {
                var ex = Assert.Throws<RegraDeNegocioException>(() => new MensagemInstantanea.KingSMS.KingSMS(Configuracao(servidor.Url)).EnviarSMS(Mensagem()));

                // With a 500 status, the exception message carries the reply body.
                Assert.Contains("falha interna", ex.Message);
            }
        }

        [Fact]
        public void EnviarSMS_WithoutToken_IsRefusedBeforeAnyRequest()
        {
            using (var servidor = new ServidorLocal(200, "{\"status\":\"success\"}"))
            {
                var configuracao = Configuracao(servidor.Url);
                // A token of one space counts as missing, so values that are only blanks are
                // refused, not just null or empty ones.
                configuracao.Token = " ";

                var ex = Assert.Throws<RegraDeNegocioException>(() => new MensagemInstantanea.KingSMS.KingSMS(configuracao).EnviarSMS(Mensagem()));

                Assert.Equal("Token não informado.", ex.Message);
                // No request reached the server, so the token check runs before any HTTP call.
                Assert.Empty(servidor.Requisicoes);
            }
        }
    }
}
