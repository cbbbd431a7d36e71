/*
 * Tests the royalty-credit client. Its entry object BaixaCreditosRoyealtiesRalsarex hands out one
 * worker per operation through asAutenticacao, asBaixaCredito and asVerificaStatus, and each takes
 * the same Configuracao. Configuracao points both the authentication URL and the consumption URL
 * at the stub and starts with access token t0. This lets the tests see which token a request
 * carries and whether a renewed one is written back to AccessTokenAtualizado.
 */
using System;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class BaixaCreditosRoyaltiesRalsarexTests
    {
        private static Configuracao Configuracao(string url)
        {
            return new Configuracao { Usuario = "u1", ClientId = "cli", ClientSecret = "seg", GrantType = "client_credentials", URLAutenticacao = url, URLConsumo = url, AccessToken = "t0" };
        }

        [Fact]
        public void SolicitarTokenAcesso_PostsTheClientCredentialsAndKeepsTheNewToken()
        {
            using (var servidor = new ServidorLocal(200, "{\"access_token\":\"novo\"}"))
            {
                var configuracao = Configuracao(servidor.Url);

                // The token from access_token is expected to be written onto the configuration
                // object passed in. The request body must carry the client id and secret as JSON
                // fields.
                new BaixaCreditosRoyealtiesRalsarex().asAutenticacao(configuracao).SolicitarTokenAcesso();

                Assert.Equal("novo", configuracao.AccessTokenAtualizado);
                Assert.Equal("/token", servidor.Requisicoes[0].Caminho);
                Assert.Contains("\"client_id\":\"cli\"", servidor.Requisicoes[0].Corpo);
                Assert.Contains("\"client_secret\":\"seg\"", servidor.Requisicoes[0].Corpo);
            }
        }

        [Fact]
        public void SolicitarTokenAcesso_ErrorStatus_ThrowsBusinessException()
        {
            // A 401 from the token route must become a RegraDeNegocioException and leave
            // AccessTokenAtualizado null.
            using (var servidor = new ServidorLocal(401, "{\"error\":\"access_denied\"}"))
            {
                var configuracao = Configuracao(servidor.Url);

                Assert.Throws<RegraDeNegocioException>(() => new BaixaCreditosRoyealtiesRalsarex().asAutenticacao(configuracao).SolicitarTokenAcesso());
                Assert.Null(configuracao.AccessTokenAtualizado);
            }
        }

        [Fact]
        public void BaixarCreditosRoyalties_TokenRefusedAfterRenewal_Throws()
        {
            // Token requests succeed, but every other route answers 401, so the write-off is
            // refused even after a renewed token. The call must throw some exception and leave
            // IDBaixaCredito null.
            using (var servidor = new ServidorLocal((metodo, caminho) =>
                caminho == "/token"
                    ? Tuple.Create(200, "{\"access_token\":\"novo\"}")
                    : Tuple.Create(401, "{\"message\":\"unauthorized\"}")))
            {
                var baixaCredito = new BaixaCredito { CNPJEmpresa = "11111111000111", DocumentoCliente = "12345678909", Quantidade = 10 };

                Assert.ThrowsAny<Exception>(() => new BaixaCreditosRoyealtiesRalsarex().asBaixaCredito(Configuracao(servidor.Url)).BaixarCreditosRoyalties(baixaCredito, new StatusBaixa()));
                Assert.Null(baixaCredito.IDBaixaCredito);
            }
        }

        [Fact]
        public void VerificarCreditosRoyalties_ReadsTheRegisteredStatusAndQuantity()
        {
            // The status route answers status registered with quantity given as the string 120.
            // The tests expect ConfirmadoRegistro, the number 120 and creation_date copied as
            // text. The existing token t0 must be sent as a bearer token to /status/ plus the id
            // passed in.
            using (var servidor = new ServidorLocal(200, "{\"status\":\"SUCCESS\",\"result\":[{\"status\":\"registered\",\"quantity\":\"120\",\"creation_date\":\"2024-03-01\"}]}"))
            {
                var statusBaixa = new StatusBaixa();

                new BaixaCreditosRoyealtiesRalsarex().asVerificaStatus(Configuracao(servidor.Url)).VerificarCreditosRoyalties("ab12", statusBaixa);

                Assert.Equal(Status.ConfirmadoRegistro, statusBaixa.Status);
                Assert.Equal(120, statusBaixa.Quantidade);
                Assert.Equal("2024-03-01", statusBaixa.DataCriacao);
                Assert.Equal("/status/ab12", servidor.Requisicoes[0].Caminho);
                Assert.Equal("Bearer t0", servidor.Requisicoes[0].Cabecalhos["Authorization"]);
            }
        }
    }
}
