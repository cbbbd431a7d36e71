/*
 * Tests AssinarNFSe on an ABRASF batch document. One test signs both the service declaration and
 * the batch, then checks where each signature lands, that it verifies with the certificate and
 * which Id it references. The other asks for a tag the document lacks and expects the exception
 * message and no Signature element.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography.Xml;
using System.Xml;
using Jalritor.NFS_e.UtilNfse;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    public class AssinarNFSeTests
    {
        /// <summary>
        /// The batch carries two Id attributes, "lote1" and "rps1", which the signature references
        /// must point to.
        /// </summary>
        private const string Lote =
            "<EnviarLoteRpsEnvio xmlns=\"http://www.abrasf.org.br/nfse.xsd\"><LoteRps Id=\"lote1\" versao=\"2.02\"><NumeroLote>1</NumeroLote>" +
            "<ListaRps><Rps><InfDeclaracaoPrestacaoServico Id=\"rps1\"><Competencia>2026-12-01</Competencia></InfDeclaracaoPrestacaoServico></Rps></ListaRps>" +
            "</LoteRps></EnviarLoteRpsEnvio>";

        [Fact]
        public void LoteEDeclaracaoRecebemAssinaturasQueConferemComOCertificado()
        {
            var certificado = CertificadoTeste.Certificado();
            // Whitespace is preserved so the document the signatures are checked against matches
            // the one that was signed.
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(Lote);

            var assinado = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps)
                .Assinar(doc, new List<string> { "InfDeclaracaoPrestacaoServico", "LoteRps" }, "Id");

            var assinaturas = assinado.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl);
            Assert.Equal(2, assinaturas.Count);
            // Each signature goes beside the element it signs and points at that element's Id.
            Assert.Equal("Rps", assinaturas[0].ParentNode.LocalName);
            Assert.Equal("EnviarLoteRpsEnvio", assinaturas[1].ParentNode.LocalName);
            var uris = new List<string>();
            foreach (XmlElement assinatura in assinaturas)
            {
                var signed = new SignedXml(assinado);
                signed.LoadXml(assinatura);
                // The second argument true checks only the signature value, without building a
                // chain, which the self-signed test certificate could not pass.
                Assert.True(signed.CheckSignature(certificado, true));
                uris.Add(((Reference)signed.SignedInfo.References[0]).Uri);
            }
            // The order follows the list given to Assinar: the inner declaration is signed first,
            // then the batch.
            Assert.Equal(new[] { "#rps1", "#lote1" }, uris);
        }

        [Fact]
        public void TagAusenteNaoAssinaENotificaFalha()
        {
            var doc = new XmlDocument();
            doc.LoadXml(Lote);

            var erro = Assert.Throws<NotImplementedException>(() =>
                new AssinarNFSe(CertificadoTeste.Certificado(), TipoServicoNFSe.Servico_enviar_lote_rps)
                    .Assinar(doc, new List<string> { "InfPedidoCancelamento" }, "Id"));
            Assert.Equal("Não foi possível assinar o arquivo!", erro.Message);
            // No signature is added before the exception, so the document is left as loaded.
            Assert.Empty(doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl));
        }
    }
}
