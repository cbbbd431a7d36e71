/*
 * Drives sending and cancelling for the IssDSF_1_0 provider against a local service, reading back
 * the signed XML documents that travel as text in mensagemXml. Sending makes three calls: the
 * batch, the batch query by the NumeroLote from the batch answer, and the query of the note by
 * RPS. That last answer fills the note, or fails the send when the note belongs to another taker.
 * Signatures are checked with the test certificate's public key, and the Fabrica collection runs
 * these tests one at a time with the other factory tests.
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
    /// The DSF family (IssDSF) through the factory: the signed batch with its RPS signature hash,
    /// the batch number and the invoice of the RPS read back, and the signed cancellation.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaDsfTests
    {
        private const string Ns = "http://proces.wsnfe2.dsfnet.com.br";

        /// <summary>
        /// The send is matched on :enviar or &lt;enviar, so the operation element is found with or
        /// without a prefix. Each inner answer is escaped into &lt;operation&gt;Return, and any
        /// body not matched gets the cancellation answer.
        /// </summary>
        private static string Resposta(string corpo)
        {
            string operacao;
            string conteudo;
            if (corpo.Contains(":enviar") || corpo.Contains("<enviar"))
            {
                operacao = "enviar";
                conteudo = "<ns1:RetornoEnvioLoteRPS xmlns:ns1=\"http://localhost:8080/WsNFe2/lote\"><Cabecalho><Sucesso>true</Sucesso>" +
                           "<InfConfirmacao><NumeroLote>4321</NumeroLote><DataEnvioLote>2026-12-10T09:31:00</DataEnvioLote></InfConfirmacao></Cabecalho></ns1:RetornoEnvioLoteRPS>";
            }
            else if (corpo.Contains("consultarLote"))
            {
                operacao = "consultarLote";
                conteudo = "<ns1:RetornoConsultaLote xmlns:ns1=\"http://localhost:8080/WsNFe2/lote\"><Cabecalho><Sucesso>true</Sucesso></Cabecalho></ns1:RetornoConsultaLote>";
            }
            else if (corpo.Contains("consultarNFSeRps"))
            {
                operacao = "consultarNFSeRps";
                // The CPFCNPJTomador here matches the taker from NotaTeste.Nota.
                // RpsJaUsadoParaOutroTomadorEAvisadoNoEnvio changes the note's taker so that the
                // two differ.
                conteudo = "<ns1:RetornoConsultaNFSeRPS xmlns:ns1=\"http://localhost:8080/WsNFe2/lote\"><Cabecalho><Sucesso>true</Sucesso></Cabecalho>" +
                           "<NotasConsultadas><Nota><NumeroNota>7788</NumeroNota><CodigoVerificacao>DSF99</CodigoVerificacao>" +
                           "<CPFCNPJTomador>11222333000181</CPFCNPJTomador></Nota></NotasConsultadas></ns1:RetornoConsultaNFSeRPS>";
            }
            else
            {
                operacao = "cancelar";
                conteudo = "<ns1:RetornoCancelamentoNFSe xmlns:ns1=\"http://localhost:8080/WsNFe2/lote\"><Cabecalho><Sucesso>true</Sucesso></Cabecalho></ns1:RetornoCancelamentoNFSe>";
            }
            return ServicoMunicipalLocal.Envelope("<" + operacao + "Response xmlns=\"" + Ns + "\"><" + operacao + "Return>" +
                                                  ServicoMunicipalLocal.Escapar(conteudo) + "</" + operacao + "Return></" + operacao + "Response>");
        }

        /// <summary>
        /// The emitter and client city codes are both 7483, so CodCidade shows 7483 whichever one
        /// the header takes. The nature T goes into Tributacao.
        /// </summary>
        private static CAD_NFSe Nota()
        {
            var nfse = NotaTeste.Nota();
            nfse.Emi_CodigoTOM = "7483";
            nfse.Cli_CodigoTOM = "7483";
            nfse.Emi_NaturezaOperacao = "T";
            nfse.Cod_TributacaoMunicipio = "620150101";
            return nfse;
        }

        /// <summary>
        /// Whitespace is kept when loading the request document, because dropping it would change
        /// the signed content and CheckSignature would fail.
        /// </summary>
        private static XmlDocument Documento(string pedidoSoap)
        {
            var soap = new XmlDocument();
            soap.LoadXml(pedidoSoap);
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(soap.GetElementsByTagName("mensagemXml")[0].InnerText);
            return doc;
        }

        [Fact]
        public void LoteAssinadoVaiAoServicoENotaDoRpsVoltaParaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.IssDSF_1_0, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, certificado);

                var lote = Documento(servico.Pedidos[0]);
                Assert.Equal("ReqEnvioLoteRPS", lote.DocumentElement.LocalName);
                Assert.Equal("7483", lote.DocumentElement["Cabecalho"]["CodCidade"].InnerText);
                var rps = lote.DocumentElement["Lote"]["RPS"];
                // The RPS Id is R followed by the RPS number, giving R55.
                Assert.Equal("R55", rps.GetAttribute("Id"));
                Assert.Equal("RPS", rps["TipoRPS"].InnerText);
                Assert.Equal("NF", rps["SerieRPS"].InnerText);
                Assert.Equal("000012345", rps["InscricaoMunicipalPrestador"].InnerText);
                Assert.Equal("T", rps["Tributacao"].InnerText);
                // Only the length of the hash is checked, not its value.
                Assert.Equal(40, rps["Assinatura"].InnerText.Length);
                Assert.Equal("Suporte tecnico", rps["Itens"]["Item"]["DiscriminacaoServico"].InnerText);
                var assinatura = new SignedXml(lote);
                assinatura.LoadXml((XmlElement)lote.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                // Passing true checks the signature against the certificate's key alone, without
                // validating the certificate chain.
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(3, servico.Pedidos.Count);
                // The batch query carries the NumeroLote 4321 from the batch answer, and the same
                // value becomes the note's protocol.
                Assert.Equal("4321", Documento(servico.Pedidos[1]).GetElementsByTagName("NumeroLote")[0].InnerText);
                Assert.Equal("4321", nfse.NumeroProtocolo);
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("7788", nfse.NumeroNFSe);
                Assert.Equal("DSF99", nfse.Codigo_Verificacao);
            }
        }

        [Fact]
        public void RpsJaUsadoParaOutroTomadorEAvisadoNoEnvio()
        {
            var nfse = Nota();
            nfse.Cli_CPF_CNPJ = "99888777000166";
            using (new ServicoMunicipalLocal(Provedor.IssDSF_1_0, Resposta))
            {
                // The note found by the RPS belongs to the taker in the answer, not to this note's
                // taker, so the send throws instead of taking that note over.
                var erro = Assert.Throws<NFSeCustomException>(() => new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado()));

                Assert.Contains("Número de RPS: 55, Série: NF já utilizado", erro.Message);
            }
        }

        [Fact]
        public void CancelamentoLevaOMotivoEmTextoEConfirmacaoCancelaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = Nota();
            // The number and verification code set here are the ones the cancellation request
            // carries.
            nfse.NumeroNFSe = "7788";
            nfse.Codigo_Verificacao = "DSF99";
            nfse.MotivoCancelamento = null;
            using (var servico = new ServicoMunicipalLocal(Provedor.IssDSF_1_0, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                // Single requires cancelling to make exactly one call, with no query before or
                // after it.
                var pedido = Documento(servico.Pedidos.Single());
                var nota = pedido.DocumentElement["Lote"]["Nota"];
                Assert.Equal("7788", nota["NumeroNota"].InnerText);
                Assert.Equal("DSF99", nota["CodigoVerificacao"].InnerText);
                // The reason typed is empty, so the chosen reason goes by its description (accents taken out, as in every request).
                Assert.Equal("Erro na emissao", nota["MotivoCancelamento"].InnerText);
                var assinatura = new SignedXml(pedido);
                assinatura.LoadXml((XmlElement)pedido.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
            }
        }
    }
}
