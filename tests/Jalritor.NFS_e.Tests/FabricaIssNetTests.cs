/*
 * Tests the ISS.net 1.0 provider through the shared send, cancel and query entry points. Each
 * answer is built by Retorno: the provider document is escaped as text inside an operation's
 * Result element in a SOAP envelope. Documento reverses that for the recorded requests, which
 * carry their payload as escaped text in an element named "xml". Resposta picks the answer by the
 * operation name found in the request, so one service can serve the whole three-call send: batch,
 * batch status, then note by RPS.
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
    /// ISS.net 1.0 (ABRASF 1.0 with its own type namespaces, "tc" prefixes and lowercase ids)
    /// through the factory: the batch signed by its lowercase id and checked against the schemas,
    /// the protocol, status and invoice read back, and the cancellation signed on the prefixed
    /// request element.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaIssNetTests
    {
        /// <summary>
        /// Namespace of ISS.net's complex types. Elements such as CpfCnpj, InfRps and
        /// InfPedidoCancelamento must be looked up in it, since a lookup without it would find
        /// nothing.
        /// </summary>
        private const string Tipos = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd";

        /// <summary>
        /// The checks are case-sensitive Contains tests on the request body, for example
        /// "ConsultarSituacaoLoteRPS" with capital RPS. Any request matching none of them gets the
        /// cancellation answer.
        /// </summary>
        private static string Resposta(string corpo)
        {
            string operacao;
            string conteudo;
            if (corpo.Contains("<RecepcionarLoteRps"))
            {
                operacao = "RecepcionarLoteRps";
                conteudo = "<EnviarLoteRpsResposta><NumeroLote>1</NumeroLote><DataRecebimento>2026-12-10T09:31:00</DataRecebimento><Protocolo>NET-3</Protocolo></EnviarLoteRpsResposta>";
            }
            else if (corpo.Contains("<ConsultarSituacaoLoteRPS"))
            {
                operacao = "ConsultarSituacaoLoteRPS";
                conteudo = "<ConsultarSituacaoLoteRpsResposta><NumeroLote>1</NumeroLote><Situacao>4</Situacao></ConsultarSituacaoLoteRpsResposta>";
            }
            else if (corpo.Contains("<ConsultarNFSePorRPS"))
            {
                operacao = "ConsultarNFSePorRPS";
                // The note is in the tc-prefixed types namespace. The test expects its Numero 4404
                // and CodigoVerificacao NET-CV to come back into the invoice.
                conteudo = "<ConsultarNfseRpsResposta xmlns:tc=\"" + Tipos + "\"><tc:CompNfse><tc:Nfse><tc:InfNfse><tc:Numero>4404</tc:Numero>" +
                           "<tc:CodigoVerificacao>NET-CV</tc:CodigoVerificacao><tc:TomadorServico><tc:IdentificacaoTomador><tc:CpfCnpj><tc:Cnpj>11222333000181</tc:Cnpj>" +
                           "</tc:CpfCnpj></tc:IdentificacaoTomador></tc:TomadorServico></tc:InfNfse></tc:Nfse></tc:CompNfse></ConsultarNfseRpsResposta>";
            }
            else
            {
                operacao = "CancelarNfse";
                conteudo = "<CancelarNfseResposta><Cancelamento><Confirmacao><InfConfirmacaoCancelamento><Sucesso>true</Sucesso>" +
                           "<DataHora>2026-12-11T10:00:00</DataHora></InfConfirmacaoCancelamento></Confirmacao></Cancelamento></CancelarNfseResposta>";
            }
            return Retorno(operacao, conteudo);
        }

        /// <summary>
        /// For operacao "CancelarNfse" this gives CancelarNfseResponse containing
        /// CancelarNfseResult, with the content escaped. The reading side therefore has to unescape
        /// the text before parsing it.
        /// </summary>
        private static string Retorno(string operacao, string conteudo)
        {
            return ServicoMunicipalLocal.Envelope("<" + operacao + "Response xmlns=\"http://www.issnetonline.com.br/webservice/nfd\"><" + operacao + "Result>" +
                                                  ServicoMunicipalLocal.Escapar(conteudo) + "</" + operacao + "Result></" + operacao + "Response>");
        }

        /// <summary>
        /// InnerText unescapes the payload of the "xml" element into a document. Whitespace is kept
        /// so the signature can be checked on exactly what was sent.
        /// </summary>
        private static XmlDocument Documento(string soap)
        {
            var envelope = new XmlDocument();
            envelope.LoadXml(soap);
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(envelope.GetElementsByTagName("xml")[0].InnerText);
            return doc;
        }

        [Fact]
        public void LoteAssinadoPeloIdMinusculoVaiAoServicoENotaDoRpsVoltaParaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.IssNet_1_0, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, certificado);

                // The send makes exactly three requests, in order: the batch, its status, and the
                // note by RPS. Pedidos[0] is therefore the batch.
                Assert.Equal(3, servico.Pedidos.Count);
                var lote = Documento(servico.Pedidos[0]);
                var loteRps = (XmlElement)lote.GetElementsByTagName("LoteRps")[0];
                // The id attribute is lowercase in this version. Only its presence is checked, not
                // its value.
                Assert.False(string.IsNullOrEmpty(loteRps.GetAttribute("id")));
                Assert.Equal("61099008000141", loteRps["CpfCnpj", Tipos]["Cnpj", Tipos].InnerText);
                var inf = (XmlElement)lote.GetElementsByTagName("InfRps", Tipos)[0];
                Assert.Equal("R55", inf.GetAttribute("id"));
                // The service item keeps its leading zero and has no dot, "0107".
                Assert.Equal("0107", inf["Servico", Tipos]["ItemListaServico", Tipos].InnerText);
                // The place of service comes out as the local service's Municipio code.
                Assert.Equal(ServicoMunicipalLocal.Municipio.ToString(), inf["Servico", Tipos]["MunicipioPrestacaoServico", Tipos].InnerText);
                var assinatura = new SignedXml(lote);
                assinatura.LoadXml((XmlElement)lote.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal("NET-3", nfse.NumeroProtocolo);
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("4404", nfse.NumeroNFSe);
                Assert.Equal("NET-CV", nfse.Codigo_Verificacao);
            }
        }

        /// <summary>
        /// The recorded request's root keeps its "p1" prefix. The InfPedidoCancelamento id is "C"
        /// plus the invoice number, and the signature over it must verify.
        /// </summary>
        [Fact]
        public void CancelamentoAssinadoNoPedidoPrefixadoVaiAoServicoECancelaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "4404";
            using (var servico = new ServicoMunicipalLocal(Provedor.IssNet_1_0, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                var pedido = Documento(servico.Pedidos.Single());
                Assert.Equal("p1:CancelarNfseEnvio", pedido.DocumentElement.Name);
                var inf = (XmlElement)pedido.GetElementsByTagName("InfPedidoCancelamento", Tipos)[0];
                Assert.Equal("C4404", inf.GetAttribute("id"));
                Assert.Equal("999", inf["IdentificacaoNfse", Tipos]["CodigoMunicipio", Tipos].InnerText);
                var assinatura = new SignedXml(pedido);
                assinatura.LoadXml((XmlElement)pedido.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
            }
        }

        /// <summary>
        /// Two separate runs. In the first, a list of messages without a confirmation gives
        /// Inconformidade, each message formatted as "Erro:… | Mensagem:… | Correção:…" and joined
        /// by Environment.NewLine; a missing Correcao leaves nothing after "Correção:". In the
        /// second, a confirmation with a DataHora alongside message E079 still gives Cancelado,
        /// with that date.
        /// </summary>
        [Fact]
        public void RespostaDoCancelamentoComErrosSemCorrecaoOuJaCanceladaELidaNaNota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "4404";
            using (new ServicoMunicipalLocal(Provedor.IssNet_1_0, corpo => Retorno("CancelarNfse",
                "<CancelarNfseResposta><ListaMensagemRetorno><MensagemRetorno><Codigo>E1</Codigo><Mensagem>M1</Mensagem><Correcao>C1</Correcao></MensagemRetorno>" +
                "<MensagemRetorno><Codigo>E2</Codigo><Mensagem>M2</Mensagem></MensagemRetorno></ListaMensagemRetorno></CancelarNfseResposta>")))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                Assert.Equal(TipoSituacaoNFSe.Inconformidade, nfse.Situacao);
                Assert.Equal("Erro:E1 | Mensagem:M1 | Correção:C1" + Environment.NewLine + "Erro:E2 | Mensagem:M2 | Correção:", nfse.SituacaoInfo);
            }

            nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "4404";
            using (new ServicoMunicipalLocal(Provedor.IssNet_1_0, corpo => Retorno("CancelarNfse",
                "<CancelarNfseResposta><Cancelamento><Confirmacao><InfConfirmacaoCancelamento><DataHora>2026-12-11T10:00:00</DataHora></InfConfirmacaoCancelamento></Confirmacao></Cancelamento>" +
                "<ListaMensagemRetorno><MensagemRetorno><Codigo>E079</Codigo><Mensagem>Nota ja cancelada</Mensagem></MensagemRetorno></ListaMensagemRetorno></CancelarNfseResposta>")))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                Assert.Equal(new DateTime(2026, 12, 11, 10, 0, 0), nfse.DataCancelamento);
            }
        }

        /// <summary>
        /// Only ListaNfse is unprefixed while CompNfse is in the types namespace. The note still
        /// has to be found, so its number and code reach the invoice.
        /// </summary>
        [Fact]
        public void ConsultaDoLoteComANotaEmitidaLeANota()
        {
            var nfse = NotaTeste.Nota();
            nfse.NumeroProtocolo = "NET-3";
            using (new ServicoMunicipalLocal(Provedor.IssNet_1_0, corpo => Retorno("ConsultarLoteRps",
                "<ConsultarLoteRpsResposta xmlns:tc=\"" + Tipos + "\"><ListaNfse><tc:CompNfse><tc:Nfse><tc:InfNfse><tc:Numero>4404</tc:Numero>" +
                "<tc:CodigoVerificacao>NET-CV</tc:CodigoVerificacao></tc:InfNfse></tc:Nfse></tc:CompNfse></ListaNfse></ConsultarLoteRpsResposta>")))
            {
                new ConsultaNFSe().Consultar(nfse, CertificadoTeste.Certificado(), UtilNfse.TipoServicoNFSe.Servico_consultar_lote_rps);

                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("4404", nfse.NumeroNFSe);
                Assert.Equal("NET-CV", nfse.Codigo_Verificacao);
            }
        }
    }
}
