/*
 * Tests Zenvia SMS through the MensagemInstantanea facade, which picks the provider from
 * Configuracao.Provedor. Each send is one POST to /send-sms with basic authentication. Acceptance
 * returns an empty string, and a refusal returns an error text built from the detail.
 */
using System;
using System.Text;
using Jalritor.Integracoes.MensagemInstantanea;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class ZenviaTests
    {
        /// <summary>
        /// The account and password here become the basic authentication credentials checked below.
        /// </summary>
        private static MensagemInstantanea.MensagemInstantanea Servico(string url)
        {
            return new MensagemInstantanea.MensagemInstantanea(new Configuracao
            {
                Provedor = Enumerados.TipoDeProvedor.Zenvia,
                BaseURL = url.TrimEnd('/'),
                Usuario = "conta",
                Senha = "s3nha"
            });
        }

        [Fact]
        public void EnviarSMS_PostsTheNumberAndTextWithBasicAuth()
        {
            using (var servidor = new ServidorLocal(200, "{\"sendSmsResponse\":{\"statusCode\":\"00\",\"detailCode\":\"000\"}}"))
            {
                var retorno = Servico(servidor.Url).EnviarSMS(new Mensagem { Telefone = "(11) 98765-4321", Texto = "Seu pedido saiu para entrega" });

                Assert.Equal(string.Empty, retorno);
                var requisicao = servidor.Requisicoes[0];
                Assert.Equal("/send-sms", requisicao.Caminho);
                // The phone "(11) 98765-4321" is reduced to its digits and prefixed with 55,
                // giving 5511987654321.
                Assert.Contains("\"to\":\"5511987654321\"", requisicao.Corpo);
                Assert.Contains("\"msg\":\"Seu pedido saiu para entrega\"", requisicao.Corpo);
                // The header holds the Base64 of account:password, as the standard basic scheme
                // defines it.
                Assert.Equal("Basic " + Convert.ToBase64String(Encoding.ASCII.GetBytes("conta:s3nha")), requisicao.Cabecalhos["Authorization"]);
            }
        }

        [Fact]
        public void EnviarSMS_RefusedStatus_ReturnsTheDetail()
        {
            using (var servidor = new ServidorLocal(200, "{\"sendSmsResponse\":{\"statusCode\":\"10\",\"detailCode\":\"140\",\"detailDescription\":\"Mobile number not covered\"}}"))
            {
                var retorno = Servico(servidor.Url).EnviarSMS(new Mensagem { Telefone = "11987654321", Texto = "Oi" });

                // The refusal arrives with HTTP 200. The text joins the detail code and the
                // description with a dash.
                Assert.Equal("Ocorreu um erro no envio do SMS. Erro 140-Mobile number not covered", retorno);
            }
        }
    }
}
