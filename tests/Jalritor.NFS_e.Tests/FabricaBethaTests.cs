/*
 * Runs one cancellation for the Betha_2_02 provider against a local service whose answer holds the
 * cancellation response, escaped, inside return, and checks what the note keeps from that answer.
 */
using System;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// Betha 2.02 (ABRASF 2.02 documents as text in nfseDadosMsg, the answer in "return") through
    /// the factory: the cancellation's answer read back.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaBethaTests
    {
        [Fact]
        public void CancelamentoJaFeitoGuardaADataDaRespostaETodasAsMensagens()
        {
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "707";
            const string resposta =
                "<CancelarNfseResposta xmlns=\"http://www.betha.com.br/e-nota-contribuinte-ws\"><RetCancelamento><NfseCancelamento><Confirmacao>" +
                "<DataHora>2026-12-11T10:00:00</DataHora></Confirmacao></NfseCancelamento></RetCancelamento><ListaMensagemRetorno>" +
                "<MensagemRetorno><Codigo>E79</Codigo><Mensagem>Nota ja cancelada</Mensagem><Correcao>Consulte a nota</Correcao></MensagemRetorno>" +
                "<MensagemRetorno><Codigo>L001</Codigo><Mensagem>Pedido registrado</Mensagem></MensagemRetorno></ListaMensagemRetorno></CancelarNfseResposta>";
            // The responder ignores the request body and returns the same envelope every time;
            // Escapar turns the inner document into text, so the library has to read return as
            // text and parse it again.
            using (new ServicoMunicipalLocal(Provedor.Betha_2_02, corpo => ServicoMunicipalLocal.Envelope(
                "<CancelarNfseResponse xmlns=\"http://www.betha.com.br/e-nota-contribuinte-ws\"><return>" +
                ServicoMunicipalLocal.Escapar(resposta) + "</return></CancelarNfseResponse>")))
            {
                new CancelarNFSe().Cancelar(nfse, CertificadoTeste.Certificado());

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                Assert.Equal(new DateTime(2026, 12, 11, 10, 0, 0), nfse.DataCancelamento);
                // Each message becomes Erro:code | Mensagem:text | Correção:fix, and the lines are
                // joined by Environment.NewLine; L001 has no Correcao, so its line ends right
                // after Correção:. Both messages are kept even though a confirmation came back.
                Assert.Equal("Erro:E79 | Mensagem:Nota ja cancelada | Correção:Consulte a nota" + Environment.NewLine +
                             "Erro:L001 | Mensagem:Pedido registrado | Correção:", nfse.SituacaoInfo);
            }
        }
    }
}
