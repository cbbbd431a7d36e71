/*
 * Drives sending and cancelling for the IMA_2_03 provider against a local service that answers by
 * the request element it finds, with the documents as XML inside the SOAP body rather than as
 * text. Sending makes two calls, GerarNfse then ConsultarNfsePorRps, and the verification code and
 * ISS value written to the note come from the query answer. Cancelling makes one call. Requests
 * are copied into their own documents so their signatures can be checked with the test
 * certificate.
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
    /// IMA (ABRASF 2.03 documents inside the NotaFiscal SOAP service) through the factory: the
    /// signed declaration read back into the request the service receives, the invoice read back
    /// by the signed query by RPS, and the signed cancellation.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaImaTests
    {
        private const string Servico = "http://nfse.abrasf.org.br";

        /// <summary>
        /// Inner elements of each answer are put in no namespace through xmlns="", while the
        /// response wrappers stay in the service namespace. A body that matches neither request
        /// gets the cancellation answer.
        /// </summary>
        private static string Resposta(string corpo)
        {
            string conteudo;
            if (corpo.Contains("GerarNfseEnvio"))
                conteudo = "<GerarNfseResponse xmlns=\"" + Servico + "\"><GerarNfseResposta><ListaNfse xmlns=\"\"><CompNfse><Nfse><InfNfse>" +
                           "<Numero>930</Numero></InfNfse></Nfse></CompNfse></ListaNfse></GerarNfseResposta></GerarNfseResponse>";
            else if (corpo.Contains("ConsultarNfseRpsEnvio"))
                conteudo = "<ConsultarNfsePorRpsResponse xmlns=\"" + Servico + "\"><ConsultarNfseRpsResposta><CompNfse xmlns=\"\"><Nfse><InfNfse>" +
                           "<Numero>930</Numero><CodigoVerificacao>IMA-CV</CodigoVerificacao><DataEmissao>2026-12-10T09:31:00</DataEmissao>" +
                           "<ValoresNfse><BaseCalculo>1000.00</BaseCalculo><Aliquota>2.00</Aliquota><ValorIss>20.00</ValorIss><ValorLiquidoNfse>1000.00</ValorLiquidoNfse></ValoresNfse>" +
                           "<DeclaracaoPrestacaoServico><InfDeclaracaoPrestacaoServico><Tomador><IdentificacaoTomador><CpfCnpj><Cnpj>11222333000181</Cnpj></CpfCnpj>" +
                           "</IdentificacaoTomador></Tomador></InfDeclaracaoPrestacaoServico></DeclaracaoPrestacaoServico></InfNfse></Nfse></CompNfse>" +
                           "</ConsultarNfseRpsResposta></ConsultarNfsePorRpsResponse>";
            else
                conteudo = "<CancelarNfseResponse xmlns=\"" + Servico + "\"><CancelarNfseResposta><RetCancelamento xmlns=\"\"><NfseCancelamento><Confirmacao>" +
                           "<DataHora>2026-12-11T10:00:00</DataHora></Confirmacao></NfseCancelamento></RetCancelamento></CancelarNfseResposta></CancelarNfseResponse>";
            return ServicoMunicipalLocal.Envelope(conteudo);
        }

        /// <summary>The request document as the service takes it out of the SOAP body.</summary>
        private static XmlDocument Documento(string soap, string pedido)
        {
            var envelope = new XmlDocument { PreserveWhitespace = true };
            envelope.LoadXml(soap);
            var doc = new XmlDocument { PreserveWhitespace = true };
            // The element named pedido in the service namespace is copied through its OuterXml
            // into a new document, with whitespace kept. This lets the signature inside it be
            // checked without the envelope around it.
            doc.LoadXml(envelope.GetElementsByTagName(pedido, Servico)[0].OuterXml);
            return doc;
        }

        /// <summary>
        /// Loads the first XML-DSig Signature and checks it with the certificate's public key
        /// alone, without validating the certificate chain.
        /// </summary>
        private static bool AssinaturaConfere(XmlDocument doc, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado)
        {
            var assinatura = new SignedXml(doc);
            assinatura.LoadXml((XmlElement)doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
            return assinatura.CheckSignature(certificado, true);
        }

        [Fact]
        public void DeclaracaoAssinadaVaiAoServicoENotaDoRpsVoltaParaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.IMA_2_03, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, certificado);

                // SOAPAction values may arrive in quotes, so the quotes are trimmed before the two
                // actions are compared in order.
                Assert.Equal(new[] { Servico + "/GerarNfse", Servico + "/ConsultarNfsePorRps" }, servico.Acoes.Select(a => a.Trim('"')).ToArray());
                var envio = Documento(servico.Pedidos[0], "GerarNfseEnvio");
                var inf = (XmlElement)envio.GetElementsByTagName("InfDeclaracaoPrestacaoServico")[0];
                // The declaration Id is R plus the RPS number 55.
                Assert.Equal("R55", inf.GetAttribute("Id"));
                Assert.Equal("55", inf["Rps"]["IdentificacaoRps"]["Numero"].InnerText);
                Assert.Equal("61099008000141", inf["Prestador"]["CpfCnpj"]["Cnpj"].InnerText);
                Assert.Equal("11222333000181", inf["Tomador"]["IdentificacaoTomador"]["CpfCnpj"]["Cnpj"].InnerText);
                Assert.True(AssinaturaConfere(envio, certificado));
                var consulta = Documento(servico.Pedidos[1], "ConsultarNfseRpsEnvio");
                Assert.Equal("55", consulta.DocumentElement["IdentificacaoRps"]["Numero"].InnerText);
                // The query is only checked to hold a Signature directly under its root; that
                // signature is not verified.
                Assert.NotNull(consulta.DocumentElement["Signature", SignedXml.XmlDsigNamespaceUrl]);

                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("930", nfse.NumeroNFSe);
                Assert.Equal("IMA-CV", nfse.Codigo_Verificacao);
                // ValorIss is read from the answer as 20.00, which is consistent with BaseCalculo
                // 1000.00 at Aliquota 2.00 percent.
                Assert.Equal(20m, nfse.Ret_ValorIss);
            }
        }

        [Fact]
        public void CancelamentoAssinadoVaiAoServicoECancelaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "930";
            using (var servico = new ServicoMunicipalLocal(Provedor.IMA_2_03, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                var pedido = Documento(servico.Pedidos.Single(), "CancelarNfseEnvio");
                var inf = (XmlElement)pedido.GetElementsByTagName("InfPedidoCancelamento")[0];
                // The request Id is C plus the note number, giving C930.
                Assert.Equal("C930", inf.GetAttribute("Id"));
                Assert.Equal("930", inf["IdentificacaoNfse"]["Numero"].InnerText);
                Assert.Equal("1", inf["CodigoCancelamento"].InnerText);
                Assert.True(AssinaturaConfere(pedido, certificado));

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                // DataCancelamento comes from the DataHora in the answer's Confirmacao.
                Assert.Equal(new DateTime(2026, 12, 11, 10, 0, 0), nfse.DataCancelamento);
            }
        }
    }
}
