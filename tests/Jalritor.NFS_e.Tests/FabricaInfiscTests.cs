/*
 * Drives sending and cancelling for the Infisc_1_1 provider against a local service that returns
 * each answer escaped inside return; the requests are likewise sent as escaped text inside the
 * operation element. Sending makes two calls, the batch and the query of its result by the batch
 * code, and writes the access key it builds into NumeroNFSe. Cancelling sends that key. Signatures
 * on both requests are checked with the test certificate.
 */
using System;
using System.Linq;
using System.Security.Cryptography.Xml;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// The Infisc family (the NFS-e itself in the batch, with an access key made when it is built)
    /// through the factory: the signed batch, the batch code and its status read back, and the
    /// signed cancellation by the access key.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaInfiscTests
    {
        /// <summary>
        /// Matches enviarLoteNotas and obterCriticaLote by name and gives the cancellation answer
        /// to anything else. Each answer goes escaped into return under &lt;operation&gt;Response.
        /// </summary>
        private static string Resposta(string corpo)
        {
            string operacao;
            string conteudo;
            if (corpo.Contains("enviarLoteNotas"))
            {
                operacao = "enviarLoteNotas";
                conteudo = "<confirmaLote><cLote>INF-900</cLote><sit>100</sit><dhRecbto>2026-12-10T09:31:00</dhRecbto></confirmaLote>";
            }
            else if (corpo.Contains("obterCriticaLote"))
            {
                operacao = "obterCriticaLote";
                conteudo = "<resultadoLote><cLote>INF-900</cLote><sit>100</sit></resultadoLote>";
            }
            else
            {
                operacao = "cancelarNotaFiscal";
                conteudo = "<resCancelaNFSe><sit>100</sit><nProt>PROT-CANC</nProt><dhRecbto>2026-12-11T10:00:00</dhRecbto></resCancelaNFSe>";
            }
            return ServicoMunicipalLocal.Envelope("<ns2:" + operacao + "Response xmlns:ns2=\"http://ws.pc.gif.com.br/\"><return>" +
                                                  ServicoMunicipalLocal.Escapar(conteudo) + "</return></ns2:" + operacao + "Response>");
        }

        /// <summary>
        /// Parses the envelope, then loads the text of the operation element in the service
        /// namespace as a document of its own. Whitespace is kept so that the signature still
        /// checks.
        /// </summary>
        private static XmlDocument Documento(string soap, string operacao)
        {
            var envelope = new XmlDocument();
            envelope.LoadXml(soap);
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(envelope.GetElementsByTagName(operacao, "http://ws.pc.gif.com.br/")[0].InnerText);
            return doc;
        }

        private static CAD_NFSe Nota()
        {
            var nfse = NotaTeste.Nota();
            // The service code set here shows up unchanged as cLCServ in the batch.
            nfse.Cod_Servico = "0107";
            return nfse;
        }

        [Fact]
        public void LoteAssinadoComAChaveDaNotaVaiAoServicoEStatusDoLoteVoltaParaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.Infisc_1_1, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, certificado);

                // There are only two calls: after the result query there is no separate query of
                // the note.
                Assert.Equal(2, servico.Pedidos.Count);
                var lote = Documento(servico.Pedidos[0], "enviarLoteNotas");
                Assert.Equal("envioLote", lote.DocumentElement.LocalName);
                var inf = lote.DocumentElement["NFS-e"]["infNFSe"];
                Assert.Equal("98", inf["Id"]["mod"].InnerText);
                // Sending wrote the access key into NumeroNFSe, and the batch carries the same key
                // as refNF. The key begins with 41, then the provider's CNPJ, then the model 98.
                Assert.Equal(nfse.NumeroNFSe, inf["Id"]["refNF"].InnerText);
                Assert.StartsWith("4161099008000141" + "98", nfse.NumeroNFSe);
                Assert.Equal("61099008000141", inf["prest"]["CNPJ"].InnerText);
                Assert.Equal("11222333000181", inf["TomS"]["CNPJ"].InnerText);
                Assert.Equal("0107", inf["det"]["serv"]["cLCServ"].InnerText);
                var assinatura = new SignedXml(lote);
                assinatura.LoadXml((XmlElement)lote.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                // The result query carries INF-900, the batch code from the send answer, and that
                // code also becomes the note's protocol.
                Assert.Equal("INF-900", Documento(servico.Pedidos[1], "obterCriticaLote").DocumentElement["cLote"].InnerText);
                Assert.Equal("INF-900", nfse.NumeroProtocolo);
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
            }
        }

        [Fact]
        public void CancelamentoAssinadoPelaChaveVaiAoServicoECancelaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = Nota();
            // This key has the same form as the one made at sending, starting with 41, the
            // provider's CNPJ and 98.
            nfse.NumeroNFSe = "41610990080001419800000005512345678";
            using (var servico = new ServicoMunicipalLocal(Provedor.Infisc_1_1, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                var pedido = Documento(servico.Pedidos.Single(), "cancelarNotaFiscal");
                Assert.Equal("pedCancelaNFSe", pedido.DocumentElement.LocalName);
                Assert.Equal(nfse.NumeroNFSe, pedido.DocumentElement["chvAcessoNFSe"].InnerText);
                // The reason goes as the code 2, not as text.
                Assert.Equal("2", pedido.DocumentElement["motivo"].InnerText);
                var assinatura = new SignedXml(pedido);
                assinatura.LoadXml((XmlElement)pedido.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                // The protocol and the date come from nProt and dhRecbto in the cancellation
                // answer.
                Assert.Equal("PROT-CANC", nfse.ProtocoloCancelamento);
                Assert.Equal(new DateTime(2026, 12, 11, 10, 0, 0), nfse.DataCancelamento);
            }
        }
    }
}
