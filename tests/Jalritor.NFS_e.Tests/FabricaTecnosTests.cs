/*
 * Tests the Tecnos provider through the shared send and cancel entry points. Each operation has
 * its own m-prefixed SOAP method whose Result holds the escaped ABRASF answer. Remessa unescapes
 * the "remessa" element of a recorded request into a document. A send makes three calls: the
 * synchronous batch, a batch query carrying the returned protocol, and a query by RPS. The tests
 * check ids, numbers past 65535 and the header.
 */
using System.Linq;
using System.Security.Cryptography.Xml;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// The Tecnos family (ABRASF 2.01 with its own header and one service per operation) through
    /// the factory: the signed synchronous batch, the protocol, the batch status and the invoice of
    /// the RPS read back, and the cancellation request.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaTecnosTests
    {
        /// <summary>
        /// ABRASF namespace of every payload element. The XPath prefix "a" and the namespaced
        /// indexers below rely on it.
        /// </summary>
        private const string Abrasf = "http://www.abrasf.org.br/nfse.xsd";

        /// <summary>
        /// Checked in order by substring of the request body. Anything matching none of them, such
        /// as the cancellation, gets the mCancelamentoNFSe answer.
        /// </summary>
        private static string Resposta(string corpo)
        {
            string operacao;
            string conteudo;
            if (corpo.Contains("mEnvioLoteRPSSincrono"))
            {
                operacao = "mEnvioLoteRPSSincrono";
                conteudo = "<EnviarLoteRpsSincronoResposta><NumeroLote>55</NumeroLote><DataRecebimento>2026-12-10T09:31:00</DataRecebimento><Protocolo>TEC-5</Protocolo></EnviarLoteRpsSincronoResposta>";
            }
            else if (corpo.Contains("mConsultaLoteRPS"))
            {
                operacao = "mConsultaLoteRPS";
                conteudo = "<ConsultarLoteRpsResposta><Situacao>4</Situacao></ConsultarLoteRpsResposta>";
            }
            else if (corpo.Contains("mConsultaNFSePorRPS"))
            {
                operacao = "mConsultaNFSePorRPS";
                conteudo = "<ConsultarNfseRpsResposta><CompNfse><Nfse><InfNfse><Numero>6006</Numero><CodigoVerificacao>TEC-CV</CodigoVerificacao>" +
                           "<TomadorServico><IdentificacaoTomador><CpfCnpj><Cnpj>11222333000181</Cnpj></CpfCnpj></IdentificacaoTomador></TomadorServico>" +
                           "</InfNfse></Nfse></CompNfse></ConsultarNfseRpsResposta>";
            }
            else
            {
                operacao = "mCancelamentoNFSe";
                conteudo = "<CancelarNfseResposta><RetCancelamento><NfseCancelamento><Confirmacao><DataHora>2026-12-11T10:00:00</DataHora></Confirmacao></NfseCancelamento></RetCancelamento></CancelarNfseResposta>";
            }
            return ServicoMunicipalLocal.Envelope("<" + operacao + "Response xmlns=\"http://tempuri.org/\"><" + operacao + "Result>" +
                                                  ServicoMunicipalLocal.Escapar(conteudo) + "</" + operacao + "Result></" + operacao + "Response>");
        }

        /// <summary>
        /// The payload is escaped text inside "remessa". InnerText unescapes it, and whitespace is
        /// kept so the signature still verifies.
        /// </summary>
        private static XmlDocument Remessa(string soap)
        {
            var envelope = new XmlDocument();
            envelope.LoadXml(soap);
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(envelope.GetElementsByTagName("remessa")[0].InnerText);
            return doc;
        }

        [Fact]
        public void LoteSincronoAssinadoVaiAoServicoENotaDoRpsVoltaParaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.Tecnos_1_0, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, certificado);

                Assert.Equal(3, servico.Pedidos.Count);
                var lote = Remessa(servico.Pedidos[0]);
                var ns = new XmlNamespaceManager(lote.NameTable);
                ns.AddNamespace("a", Abrasf);
                // The lot id is "L" plus the RPS number; setting the RPS to 70000 gives "L70000"
                // in the later test. In the same document InfDeclaracaoPrestacaoServico uses a
                // lowercase "id".
                Assert.Equal("L55", lote.SelectSingleNode("/a:EnviarLoteRpsSincronoEnvio/a:LoteRps/@Id", ns).Value);
                // tcDeclaracaoPrestacaoServico and, further down, tcDadosServico appear as element
                // names wrapping the ABRASF content, so the paths must include them.
                var inf = (XmlElement)lote.SelectSingleNode("//a:tcDeclaracaoPrestacaoServico/a:InfDeclaracaoPrestacaoServico", ns);
                Assert.Equal("R55", inf.GetAttribute("id"));
                Assert.Equal("61099008000141", inf.SelectSingleNode("a:Prestador/a:CpfCnpj/a:Cnpj", ns).InnerText);
                Assert.Equal("11222333000181", inf.SelectSingleNode("a:Tomador/a:IdentificacaoTomador/a:CpfCnpj/a:Cnpj", ns).InnerText);
                // The service amount goes out as "1000", with no decimal places.
                Assert.Equal("1000", inf.SelectSingleNode("a:Servico/a:tcDadosServico/a:Valores/a:ValorServicos", ns).InnerText);
                var assinatura = new SignedXml(lote);
                assinatura.LoadXml((XmlElement)lote.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                // The second request, the batch query, must carry protocol TEC-5 from the first
                // answer, so the batch query can only follow the batch.
                Assert.Equal("TEC-5", Remessa(servico.Pedidos[1]).GetElementsByTagName("Protocolo", Abrasf)[0].InnerText);
                Assert.Equal("TEC-5", nfse.NumeroProtocolo);
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("6006", nfse.NumeroNFSe);
                Assert.Equal("TEC-CV", nfse.Codigo_Verificacao);
            }
        }

        [Fact]
        public void CancelamentoLevaANotaEOMotivoEConfirmacaoCancelaANota()
        {
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "6006";
            nfse.NumeroProtocolo = "TEC-5";
            using (var servico = new ServicoMunicipalLocal(Provedor.Tecnos_1_0, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, CertificadoTeste.Certificado());

                var pedido = Remessa(servico.Pedidos.Single());
                var inf = (XmlElement)pedido.GetElementsByTagName("InfPedidoCancelamento", Abrasf)[0];
                Assert.Equal("6006", inf["IdentificacaoNfse", Abrasf]["Numero", Abrasf].InnerText);
                // Cancellation code 1 is sent together with the reason text.
                Assert.Equal("1", inf["CodigoCancelamento", Abrasf].InnerText);
                Assert.Equal("Erro na emissao", inf["MotivoCancelamento", Abrasf].InnerText);
                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
            }
        }

        /// <summary>
        /// An invoice number past 65535, 2026000123, must go out whole in IdentificacaoNfse/Numero,
        /// not cut down.
        /// </summary>
        [Fact]
        public void CancelamentoDeNotaAcimaDe65535LevaONumeroInteiro()
        {
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "2026000123";
            nfse.NumeroProtocolo = "TEC-5";
            using (var servico = new ServicoMunicipalLocal(Provedor.Tecnos_1_0, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, CertificadoTeste.Certificado());

                var inf = Remessa(servico.Pedidos.Single()).GetElementsByTagName("InfPedidoCancelamento", Abrasf)[0];
                Assert.Equal("2026000123", inf["IdentificacaoNfse", Abrasf]["Numero", Abrasf].InnerText);
                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
            }
        }

        [Fact]
        public void RpsAcimaDe65535VaiNoLoteENaConsultaComONumeroInteiro()
        {
            var nfse = NotaTeste.Nota();
            // Both the note number and the RPS number are set to 70000, so the RPS id, the lot id
            // and the lot number all derive from the same value.
            nfse.NumeroNota = nfse.NumeroRPS = "70000";
            using (var servico = new ServicoMunicipalLocal(Provedor.Tecnos_1_0, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado());

                var lote = Remessa(servico.Pedidos[0]);
                var ns = new XmlNamespaceManager(lote.NameTable);
                ns.AddNamespace("a", Abrasf);
                Assert.Equal("L70000", lote.SelectSingleNode("/a:EnviarLoteRpsSincronoEnvio/a:LoteRps/@Id", ns).Value);
                Assert.Equal("70000", lote.SelectSingleNode("//a:LoteRps/a:NumeroLote", ns).InnerText);
                Assert.Equal("70000", lote.SelectSingleNode("//a:Rps/a:IdentificacaoRps/a:Numero", ns).InnerText);
                // Pedidos[2] is the query by RPS, the third call, and it too carries the full
                // 70000.
                var consulta = Remessa(servico.Pedidos[2]);
                Assert.Equal("70000", consulta.GetElementsByTagName("IdentificacaoRps", Abrasf)[0]["Numero", Abrasf].InnerText);
                Assert.Equal("6006", nfse.NumeroNFSe);
            }
        }

        /// <summary>
        /// The "cabecalho" element carries the header as escaped text. It must parse as XML on its
        /// own, with versao "20.01".
        /// </summary>
        [Fact]
        public void CabecalhoVaiComoXmlBemFormado()
        {
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "6006";
            nfse.NumeroProtocolo = "TEC-5";
            using (var servico = new ServicoMunicipalLocal(Provedor.Tecnos_1_0, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, CertificadoTeste.Certificado());

                var envelope = new XmlDocument();
                envelope.LoadXml(servico.Pedidos.Single());
                var cabecalho = new XmlDocument();
                cabecalho.LoadXml(envelope.GetElementsByTagName("cabecalho")[0].InnerText);
                Assert.Equal("20.01", cabecalho.DocumentElement.GetAttribute("versao"));
            }
        }
    }
}
