/*
 * Tests the ISS.net 2.04 provider through the shared cancel and query entry points. Here the
 * request document sits as plain XML inside the SOAP element nfseDadosMsg, and the answers put the
 * response document, also unescaped, inside outputXML. One test checks the signed cancellation
 * request and the cancelled state read from its confirmation. The other checks that a query by RPS
 * answered with code E10 still ends as a success.
 */
using System.Linq;
using System.Security.Cryptography.Xml;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// ISS.net 2.04 (ABRASF 2.04 documents as bare XML in nfseDadosMsg) through the factory: the
    /// signed cancellation inside the SOAP envelope and the service's answer, XML in the
    /// envelope, read back; a query by RPS answered with E10 (substituted note) ends processed.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaIssNet204Tests
    {
        /// <summary>
        /// The answer's confirmation holds only a DataHora. That value alone is enough for the note
        /// to be marked Cancelado and to get its DataCancelamento.
        /// </summary>
        [Fact]
        public void CancelamentoAssinadoVaiNoEnvelopeECancelaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "604";
            using (var servico = new ServicoMunicipalLocal(Provedor.IssNet_2_04, corpo => ServicoMunicipalLocal.Envelope(
                "<CancelarNfseResponse xmlns=\"http://nfse.abrasf.org.br\"><outputXML>" +
                "<CancelarNfseResposta><RetCancelamento><NfseCancelamento><Confirmacao><DataHora>2026-12-11T10:00:00</DataHora></Confirmacao>" +
                "</NfseCancelamento></RetCancelamento></CancelarNfseResposta></outputXML></CancelarNfseResponse>")))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                var envelope = new XmlDocument();
                envelope.LoadXml(servico.Pedidos.Single());
                var pedido = new XmlDocument { PreserveWhitespace = true };
                // The request is read from InnerXml, not InnerText, because in this version it is
                // embedded as elements rather than as escaped text.
                pedido.LoadXml(envelope.GetElementsByTagName("nfseDadosMsg")[0].InnerXml.Trim());
                var inf = (XmlElement)pedido.GetElementsByTagName("InfPedidoCancelamento")[0];
                // The cancellation id is "C" followed by the invoice number, so 604 gives "C604".
                Assert.Equal("C604", inf.GetAttribute("Id"));
                Assert.Equal("604", inf["IdentificacaoNfse"]["Numero"].InnerText);
                var assinatura = new SignedXml(pedido);
                assinatura.LoadXml((XmlElement)pedido.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                Assert.Equal(new System.DateTime(2026, 12, 11, 10, 0, 0), nfse.DataCancelamento);
            }
        }

        /// <summary>
        /// Even though the answer holds only the error code E10 and no invoice, the note ends as
        /// Processado_Com_Sucesso with the fixed SituacaoInfo text checked below.
        /// </summary>
        [Fact]
        public void ConsultaPorRpsComNotaSubstituidaE10FicaProcessadaComSucesso()
        {
            var nfse = NotaTeste.Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.IssNet_2_04, corpo => ServicoMunicipalLocal.Envelope(
                "<ConsultarNfsePorRpsResponse xmlns=\"http://nfse.abrasf.org.br\"><outputXML><ConsultarNfseRpsResposta><ListaMensagemRetorno>" +
                "<MensagemRetorno><Codigo>E10</Codigo><Mensagem>RPS substituido</Mensagem></MensagemRetorno></ListaMensagemRetorno></ConsultarNfseRpsResposta></outputXML></ConsultarNfsePorRpsResponse>")))
            {
                new ConsultaNFSe().Consultar(nfse, CertificadoTeste.Certificado(), UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);

                Assert.Equal("4 – Processado com Sucesso;", nfse.SituacaoInfo);
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
            }
        }
    }
}
