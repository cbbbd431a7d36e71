/*
 * Tests EnviarMensagem sending a WhatsApp template through the Cloud API to ServidorLocal on a
 * fixed port. A success stores the returned message id on the message. An error reply is thrown as
 * RegraDeNegocioException with a described cause.
 */
using System;
using System.Collections.Generic;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    /// <summary>
    /// The Cloud API address comes from the WhatsAppCloudApiUrl setting (App.config), which points
    /// at the port these tests listen on.
    /// </summary>
    public class WhatsAppTests
    {
        /// <summary>
        /// Tests run one at a time by the assembly-level setting, and each using block frees the
        /// listener, so both tests can share this port.
        /// </summary>
        private const int Porta = 47813;

        private static ParametrosWhatsapp Parametros()
        {
            return new ParametrosWhatsapp { AccessToken = "tk-wa", WhatsAppBusinessPhoneNumberId = "5511" };
        }

        private static ParametrosEnvioMensagem Mensagem()
        {
            return new ParametrosEnvioMensagem
            {
                TelefoneDestinatario = "5511987654321",
                Whatsapp = new ConfiguracoesWhatsapp { NomeTemplate = "pedido_enviado", ComponentesTemplate = new List<string> { "Maria" } }
            };
        }

        [Fact]
        public void Enviar_PostsTheTemplateAndKeepsTheMessageId()
        {
            using (var servidor = new ServidorLocal(Porta, (m, c) => Tuple.Create(200, "{\"messages\":[{\"id\":\"wamid.77\"}]}")))
            {
                var mensagem = Mensagem();
                new EnviarMensagem(Parametros()).Enviar(mensagem);

                var requisicao = servidor.Requisicoes[0];
                // The phone number id 5511 is the path segment before messages.
                Assert.Equal("/v18.0/5511/messages", requisicao.Caminho);
                Assert.Equal("Bearer tk-wa", requisicao.Cabecalhos["Authorization"]);
                Assert.Contains("\"name\":\"pedido_enviado\"", requisicao.Corpo);
                Assert.Contains("Maria", requisicao.Corpo);
                // Enviar returns nothing here. The success flag and the id wamid.77, read from
                // messages[0].id, are written back onto the message passed in.
                Assert.True(mensagem.MensagemEnviadaComSucesso);
                Assert.Equal("wamid.77", mensagem.Whatsapp.IdTemplateMensagemMeta);
            }
        }

        [Fact]
        public void Enviar_ErrorStatus_ThrowsTheDescribedCode()
        {
            const string erro = "{\"error\":{\"message\":\"(#132001) Template name does not exist\",\"type\":\"OAuthException\",\"code\":132001}}";
            using (new ServidorLocal(Porta, (m, c) => Tuple.Create(404, erro)))
            {
                var ex = Assert.Throws<RegraDeNegocioException>(() => new EnviarMensagem(Parametros()).Enviar(Mensagem()));

                // The error with code 132001 comes out described as Template inexistente.
                Assert.Contains("Template inexistente", ex.Message);
            }
        }
    }
}
