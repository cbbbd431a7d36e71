/*
 * Tests the AnotaAi order-status call against a ServidorLocal stub, which answers with a fixed
 * status code and body and records each request it receives. Every test sends the same
 * cancellation from Cancelamento, so only the stubbed reply changes. On success the assertions
 * inspect the recorded POST. A refusal in the JSON, a JSON error under status 400 and a plain-text
 * 400 body must each surface as a RegraDeNegocioException carrying the service's own text.
 */
using Jalritor.Integracoes.ECommercesDelivery;
using Jalritor.Integracoes.ECommercesDelivery.AnotaAi;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class AnotaAiTests
    {
        /// <summary>
        /// The shared cancellation: its IdEvento ev42 is expected as the last segment of the cancel
        /// route, and its MotivoCancelamento as the justification field of the body.
        /// </summary>
        private static PedidoStatus Cancelamento()
        {
            return new PedidoStatus { IdEvento = "ev42", Status = (int)StatusPedido.Cancelado, MotivoCancelamento = "Cliente desistiu" };
        }

        [Fact]
        public void AlterarStatusPedido_Cancelado_PostsTheReasonToTheCancelRoute()
        {
            using (var servidor = new ServidorLocal(200, "{\"success\":true,\"message\":\"ok\"}"))
            {
                new AnotaAi(servidor.Url, "tk-loja").AlterarStatusPedido(Cancelamento());

                var requisicao = servidor.Requisicoes[0];
                Assert.Equal("POST", requisicao.Metodo);
                Assert.Equal("/partnerauth/order/cancel/ev42", requisicao.Caminho);
                Assert.Equal("tk-loja", requisicao.Cabecalhos["authorization"]);
                Assert.Contains("\"justification\":\"Cliente desistiu\"", requisicao.Corpo);
            }
        }

        [Fact]
        public void AlterarStatusPedido_Refused_ThrowsItsMessage()
        {
            // The status is 200 but success is false, so the refusal must still be raised, with
            // the message field as its text.
            using (var servidor = new ServidorLocal(200, "{\"success\":false,\"message\":\"Pedido já finalizado\"}"))
            {
                var ex = Assert.Throws<RegraDeNegocioException>(() => new AnotaAi(servidor.Url, "tk-loja").AlterarStatusPedido(Cancelamento()));

                Assert.Equal("Pedido já finalizado", ex.Message);
            }
        }

        [Fact]
        public void AlterarStatusPedido_ErrorStatus_ThrowsTheServiceMessage()
        {
            using (var servidor = new ServidorLocal(400, "{\"success\":false,\"message\":\"Evento inexistente\"}"))
            {
                var ex = Assert.Throws<RegraDeNegocioException>(() => new AnotaAi(servidor.Url, "tk-loja").AlterarStatusPedido(Cancelamento()));

                Assert.Equal("Evento inexistente", ex.Message);
            }
        }

        [Fact]
        public void AlterarStatusPedido_ErrorStatusWithPlainText_ThrowsTheText()
        {
            // A body that is not JSON, on an error status, is expected word for word as the
            // exception message.
            using (var servidor = new ServidorLocal(400, "Requisicao invalida"))
            {
                var ex = Assert.Throws<RegraDeNegocioException>(() => new AnotaAi(servidor.Url, "tk-loja").AlterarStatusPedido(Cancelamento()));

                Assert.Equal("Requisicao invalida", ex.Message);
            }
        }
    }
}
