/*
 * Runs the SpeedGov and Publica sends and cancellations through the factory against a
 * ServicoMunicipalLocal opened for each test. That service records each request body in Pedidos,
 * in call order, and answers by passing the body to the responder it was given. Resposta picks a
 * SOAP answer from the operation name found in the body. Documento pulls the signed XML out of a
 * request so the tests can check its fields and signatures. A SpeedGov send makes three calls, and
 * the second carries the protocol returned by the first.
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
    /// The ABRASF 1.0 family (SpeedGov) through the factory: the batch goes out signed, the
    /// answers (protocol, batch processed, the invoice of the RPS) come back into the invoice, and
    /// a cancellation request is built and signed; Publica numbers its batch by date and time.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaAbrasf1Tests
    {
        /// <summary>
        /// Schema of the SpeedGov types: the RPS fields, the batch's Cnpj and the cancellation
        /// request are looked up here, while the batch root and LoteRps sit in the separate envio
        /// schema.
        /// </summary>
        private const string Tipos = "http://ws.speedgov.com.br/tipos_v1.xsd";

        /// <summary>
        /// Matches the operation name anywhere in the body. Any body naming none of the three
        /// queries is answered as a cancellation, so this one responder serves every test in the
        /// class.
        /// </summary>
        private static string Resposta(string corpo)
        {
            string conteudo;
            string operacao;
            if (corpo.Contains("RecepcionarLoteRps"))
            {
                operacao = "RecepcionarLoteRpsResponse";
                conteudo = "<EnviarLoteRpsResposta><NumeroLote>20261210</NumeroLote><DataRecebimento>2026-12-10T09:31:00</DataRecebimento><Protocolo>PROT-77</Protocolo></EnviarLoteRpsResposta>";
            }
            else if (corpo.Contains("ConsultarSituacaoLoteRps"))
            {
                operacao = "ConsultarSituacaoLoteRpsResponse";
                conteudo = "<ConsultarSituacaoLoteRpsResposta><NumeroLote>20261210</NumeroLote><Situacao>4</Situacao></ConsultarSituacaoLoteRpsResposta>";
            }
            else if (corpo.Contains("ConsultarNfsePorRps"))
            {
                operacao = "ConsultarNfsePorRpsResponse";
                conteudo = "<ConsultarNfseRpsResposta><CompNfse><Nfse><InfNfse><Numero>9001</Numero><CodigoVerificacao>AB12CD</CodigoVerificacao>" +
                           "<Servico><Valores><BaseCalculo>1000.00</BaseCalculo><Aliquota>2.00</Aliquota><ValorIss>20.00</ValorIss><ValorLiquidoNfse>1000.00</ValorLiquidoNfse></Valores></Servico>" +
                           "<TomadorServico><IdentificacaoTomador><CpfCnpj><Cnpj>11222333000181</Cnpj></CpfCnpj></IdentificacaoTomador></TomadorServico>" +
                           "</InfNfse></Nfse></CompNfse></ConsultarNfseRpsResposta>";
            }
            else
            {
                operacao = "CancelarNfseResponse";
                conteudo = "<CancelarNfseResposta><Cancelamento><Confirmacao><InfConfirmacaoCancelamento><Sucesso>true</Sucesso>" +
                           "<DataHora>2026-12-11T10:00:00</DataHora></InfConfirmacaoCancelamento></Confirmacao></Cancelamento></CancelarNfseResposta>";
            }
            // The answer document is escaped into return, so it arrives as that element's text,
            // not as child elements. xmlns="" keeps return out of the ABRASF namespace that the
            // operation element declares.
            return ServicoMunicipalLocal.Envelope("<" + operacao + " xmlns=\"http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd\"><return xmlns=\"\">" +
                                                  ServicoMunicipalLocal.Escapar(conteudo) + "</return></" + operacao + ">");
        }

        /// <summary>
        /// Requests carry the signed XML as the text of a parameters element.
        /// </summary>
        private static XmlDocument Documento(string pedidoSoap)
        {
            var soap = new XmlDocument();
            soap.LoadXml(pedidoSoap);
            // Whitespace is preserved on reload because dropping it changes the signed content and
            // makes CheckSignature fail.
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(soap.GetElementsByTagName("parameters")[0].InnerText);
            return doc;
        }

        [Fact]
        public void LoteAssinadoVaiAoServicoEANotaDoRpsVoltaParaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.SpeedGov_1_0, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, certificado);

                // Three requests: the batch first, then the status query and the RPS query that
                // feed the answers below.
                Assert.Equal(3, servico.Pedidos.Count);
                var lote = Documento(servico.Pedidos[0]);
                var ns = new XmlNamespaceManager(lote.NameTable);
                ns.AddNamespace("t", Tipos);
                ns.AddNamespace("e", "http://ws.speedgov.com.br/enviar_lote_rps_envio_v1.xsd");
                Assert.Equal("EnviarLoteRpsEnvio", lote.DocumentElement.LocalName);
                // Both Ids are a letter before a number: L before the batch number, and R before
                // the RPS number, so RPS 55 of the test invoice gets R55.
                Assert.Equal("L20261210", lote.SelectSingleNode("/e:EnviarLoteRpsEnvio/e:LoteRps/@Id", ns).Value);
                Assert.Equal("61099008000141", lote.SelectSingleNode("//e:LoteRps/t:Cnpj", ns).InnerText);
                var inf = (XmlElement)lote.SelectSingleNode("//t:ListaRps/t:Rps/t:InfRps", ns);
                Assert.Equal("R55", inf.GetAttribute("Id"));
                Assert.Equal("55", inf.SelectSingleNode("t:IdentificacaoRps/t:Numero", ns).InnerText);
                // The service value goes without decimals, 1000 and not 1000.00.
                Assert.Equal("1000", inf.SelectSingleNode("t:Servico/t:Valores/t:ValorServicos", ns).InnerText);
                Assert.Equal("01.07", inf.SelectSingleNode("t:Servico/t:ItemListaServico", ns).InnerText);
                Assert.Equal("11222333000181", inf.SelectSingleNode("t:Tomador/t:IdentificacaoTomador/t:CpfCnpj/t:Cnpj", ns).InnerText);

                var assinaturas = lote.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl);
                // Two signatures are expected. Each one is verified against the element that holds
                // it. Passing true checks only the signature with the certificate's key, not the
                // certificate chain.
                Assert.Equal(2, assinaturas.Count);
                foreach (XmlElement assinatura in assinaturas)
                {
                    var signed = new SignedXml((XmlElement)assinatura.ParentNode);
                    signed.LoadXml(assinatura);
                    Assert.True(signed.CheckSignature(certificado, true));
                }

                // The status query reuses the protocol PROT-77 from the batch answer, so it cannot
                // be built before that answer is read.
                Assert.Contains("<Protocolo>PROT-77</Protocolo>", Documento(servico.Pedidos[1]).OuterXml);
                // The protocol comes from the batch answer, and the number and verification code
                // come from the invoice returned for the RPS.
                Assert.Equal("PROT-77", nfse.NumeroProtocolo);
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("9001", nfse.NumeroNFSe);
                Assert.Equal("AB12CD", nfse.Codigo_Verificacao);
            }
        }

        /// <summary>
        /// Publica numbers the batch with the local time formatted yyyyMMddHHmmss. The responder
        /// always answers a refusal (E45), so the send stops after the one request that Single
        /// demands.
        /// </summary>
        [Fact]
        public void LoteDaPublicaLevaDataEHoraCompletasNoNumero()
        {
            var nfse = NotaTeste.Nota();
            const string recusa = "<EnviarLoteRpsResposta xmlns=\"http://www.publica.inf.br\"><ListaMensagemRetorno><MensagemRetorno>" +
                                  "<Codigo>E45</Codigo><Mensagem>Recusado</Mensagem></MensagemRetorno></ListaMensagemRetorno></EnviarLoteRpsResposta>";
            System.Func<string, string> resposta = corpo => ServicoMunicipalLocal.Envelope(
                "<RecepcionarLoteRpsResponse xmlns=\"http://service.nfse.integracao.ws.publica/\"><RecepcionarLoteRpsResult>" +
                ServicoMunicipalLocal.Escapar(recusa) + "</RecepcionarLoteRpsResult></RecepcionarLoteRpsResponse>");
            using (var servico = new ServicoMunicipalLocal(Provedor.Publica_1_0, resposta))
            {
                // Clock readings taken just before and after the send bracket the batch number,
                // even when the send crosses a second boundary.
                long antes = long.Parse(DateTime.Now.ToString("yyyyMMddHHmmss"));
                new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado());
                long depois = long.Parse(DateTime.Now.ToString("yyyyMMddHHmmss"));

                var soap = new XmlDocument();
                soap.LoadXml(servico.Pedidos.Single());
                var lote = new XmlDocument();
                // Publica carries the batch as the text of an element named XML rather than
                // parameters, so Documento does not fit here.
                lote.LoadXml(soap.GetElementsByTagName("XML")[0].InnerText);
                var numero = lote.GetElementsByTagName("NumeroLote", "http://www.publica.inf.br")[0].InnerText;
                // The number sent is also kept on the invoice in NumeroLote.
                Assert.Equal(nfse.NumeroLote, numero);
                Assert.InRange(long.Parse(numero), antes, depois);
            }
        }

        /// <summary>
        /// Cancelling invoice 9001 sends one request with Id C9001 and code 1. It is signed over
        /// the whole document, and a Sucesso answer sets the state to cancelled with the answer's
        /// DataHora.
        /// </summary>
        [Fact]
        public void CancelamentoAssinadoVaiAoServicoEConfirmacaoCancelaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "9001";
            using (var servico = new ServicoMunicipalLocal(Provedor.SpeedGov_1_0, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                var pedido = Documento(servico.Pedidos.Single());
                var inf = (XmlElement)pedido.GetElementsByTagName("InfPedidoCancelamento", Tipos)[0];
                Assert.Equal("C9001", inf.GetAttribute("Id"));
                Assert.Equal("1", inf["CodigoCancelamento", Tipos].InnerText);
                Assert.Equal("9001", inf["IdentificacaoNfse", Tipos]["Numero", Tipos].InnerText);
                var assinatura = new SignedXml(pedido);
                assinatura.LoadXml((XmlElement)pedido.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                Assert.Equal(new DateTime(2026, 12, 11, 10, 0, 0), nfse.DataCancelamento);
            }
        }

        /// <summary>
        /// The answer holds both a confirmation and a message list. The invoice is still cancelled
        /// with the answer's date, and every message is kept.
        /// </summary>
        [Fact]
        public void NotaJaCanceladaGuardaADataDaRespostaETodasAsMensagens()
        {
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "9001";
            const string conteudo = "<CancelarNfseResposta><Cancelamento><Confirmacao><InfConfirmacaoCancelamento><Sucesso>true</Sucesso>" +
                                    "<DataHora>2026-12-11T10:00:00</DataHora></InfConfirmacaoCancelamento></Confirmacao></Cancelamento>" +
                                    "<ListaMensagemRetorno><MensagemRetorno><Codigo>E79</Codigo><Mensagem>NFS-e ja cancelada</Mensagem><Correcao>Nenhuma</Correcao></MensagemRetorno>" +
                                    "<MensagemRetorno><Codigo>A01</Codigo><Mensagem>Aviso</Mensagem></MensagemRetorno></ListaMensagemRetorno></CancelarNfseResposta>";
            // Cancellation is the only call, so the responder ignores the body.
            System.Func<string, string> resposta = corpo => ServicoMunicipalLocal.Envelope(
                "<CancelarNfseResponse xmlns=\"http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd\"><return xmlns=\"\">" +
                ServicoMunicipalLocal.Escapar(conteudo) + "</return></CancelarNfseResponse>");
            using (new ServicoMunicipalLocal(Provedor.SpeedGov_1_0, resposta))
            {
                new CancelarNFSe().Cancelar(nfse, CertificadoTeste.Certificado());

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                Assert.Equal(new DateTime(2026, 12, 11, 10, 0, 0), nfse.DataCancelamento);
                // SituacaoInfo joins the messages one per line as Erro, Mensagem and Correção, and
                // leaves Correção empty for a message that has none.
                Assert.Equal("Erro:E79 | Mensagem:NFS-e ja cancelada | Correção:Nenhuma" + Environment.NewLine +
                             "Erro:A01 | Mensagem:Aviso | Correção:", nfse.SituacaoInfo);
            }
        }
    }
}
