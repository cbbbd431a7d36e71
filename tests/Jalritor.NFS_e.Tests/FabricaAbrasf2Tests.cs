/*
 * Runs the SigCorp 2.04 send, the RPS query and the cancellation through the factory against the
 * local service. Resposta answers GerarNfse and ConsultarNfsePorRps with the same invoice Nfse,
 * which Resultado escapes into a Result element. The cancellation reply goes straight into the
 * envelope instead. Documento reads the signed request out of the element named xml. Each test
 * checks the request built from NotaTeste's invoice and the fields the answer writes back.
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
    /// The ABRASF 2 family (SigCorp 2.04) through the factory: the signed declaration of the RPS and
    /// the invoice issued at once read back, the query of the invoice by RPS, and the signed
    /// cancellation.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaAbrasf2Tests
    {
        private const string Abrasf = "http://www.abrasf.org.br/nfse.xsd";

        /// <summary>
        /// One invoice, number 3030 with code SIG-7, is shared by the send and query answers, so
        /// both tests expect the same fields back.
        /// </summary>
        private const string Nfse =
            "<CompNfse><Nfse><InfNfse><Numero>3030</Numero><CodigoVerificacao>SIG-7</CodigoVerificacao>" +
            "<ValoresNfse><BaseCalculo>1000.00</BaseCalculo><Aliquota>2.00</Aliquota><ValorIss>20.00</ValorIss><ValorLiquidoNfse>1000.00</ValorLiquidoNfse></ValoresNfse>" +
            "<DeclaracaoPrestacaoServico><InfDeclaracaoPrestacaoServico><Tomador><IdentificacaoTomador><CpfCnpj><Cnpj>11222333000181</Cnpj></CpfCnpj></IdentificacaoTomador></Tomador>" +
            "</InfDeclaracaoPrestacaoServico></DeclaracaoPrestacaoServico></InfNfse></Nfse></CompNfse>";

        /// <summary>
        /// Any body naming neither GerarNfse nor ConsultarNfsePorRps is answered as a cancellation.
        /// </summary>
        private static string Resposta(string corpo)
        {
            if (corpo.Contains("GerarNfse"))
                return Resultado("GerarNfse", "<GerarNfseResposta xmlns=\"" + Abrasf + "\"><ListaNfse>" + Nfse + "</ListaNfse></GerarNfseResposta>");
            if (corpo.Contains("ConsultarNfsePorRps"))
                return Resultado("ConsultarNfsePorRps", "<ConsultarNfseRpsResposta xmlns=\"" + Abrasf + "\">" + Nfse + "</ConsultarNfseRpsResposta>");
            // Unlike Resultado's answers, this reply sits as child elements inside
            // CancelarNfseResponse, not as escaped text. Its only data is the DataHora that
            // becomes the cancellation date.
            return ServicoMunicipalLocal.Envelope("<CancelarNfseResponse><CancelarNfseResposta xmlns=\"" + Abrasf + "\"><RetCancelamento><NfseCancelamento><Confirmacao>" +
                                                  "<DataHora>2026-12-11T10:00:00</DataHora></Confirmacao></NfseCancelamento></RetCancelamento></CancelarNfseResposta></CancelarNfseResponse>");
        }

        /// <summary>
        /// Wraps a document as escaped text in operation+Response and operation+Result. For
        /// example, GerarNfse gives GerarNfseResponse holding GerarNfseResult.
        /// </summary>
        private static string Resultado(string operacao, string documento)
        {
            return ServicoMunicipalLocal.Envelope("<" + operacao + "Response><" + operacao + "Result>" + ServicoMunicipalLocal.Escapar(documento) +
                                                  "</" + operacao + "Result></" + operacao + "Response>");
        }

        /// <summary>
        /// Takes the first element named xml from the SOAP request and reloads its text with
        /// whitespace kept, so the signature digest still matches.
        /// </summary>
        private static XmlDocument Documento(string pedidoSoap)
        {
            var soap = new XmlDocument();
            soap.LoadXml(pedidoSoap);
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(soap.GetElementsByTagName("xml")[0].InnerText);
            return doc;
        }

        [Fact]
        public void DeclaracaoAssinadaGeraANotaQueVoltaNaResposta()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.SigCorp_2_04, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, certificado);

                // GerarNfse returns the invoice at once, so a send is a single request with no
                // later query.
                Assert.Single(servico.Pedidos);
                var gerar = Documento(servico.Pedidos[0]);
                var ns = new XmlNamespaceManager(gerar.NameTable);
                ns.AddNamespace("a", Abrasf);
                Assert.Equal("GerarNfseEnvio", gerar.DocumentElement.LocalName);
                var inf = (XmlElement)gerar.SelectSingleNode("/a:GerarNfseEnvio/a:Rps/a:InfDeclaracaoPrestacaoServico", ns);
                // Only the presence of an Id is required, not a set form.
                Assert.False(string.IsNullOrEmpty(inf.GetAttribute("Id")));
                Assert.Equal("55", inf.SelectSingleNode("a:Rps/a:IdentificacaoRps/a:Numero", ns).InnerText);
                Assert.Equal("61099008000141", inf.SelectSingleNode("a:Prestador/a:CpfCnpj/a:Cnpj", ns).InnerText);
                // The union finds the taker under either TomadorServico or Tomador, so the check
                // holds for both element names.
                Assert.Equal("11222333000181", inf.SelectSingleNode("a:TomadorServico/a:IdentificacaoTomador/a:CpfCnpj/a:Cnpj | a:Tomador/a:IdentificacaoTomador/a:CpfCnpj/a:Cnpj", ns).InnerText);
                // Only the presence of ValorServicos is checked, not its value.
                Assert.NotNull(inf.SelectSingleNode("a:Servico/a:Valores/a:ValorServicos", ns));
                var assinatura = new SignedXml(gerar);
                assinatura.LoadXml((XmlElement)gerar.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("3030", nfse.NumeroNFSe);
                Assert.Equal("SIG-7", nfse.Codigo_Verificacao);
            }
        }

        /// <summary>
        /// A by-RPS query sends one ConsultarNfseRpsEnvio, and its answer fills the same fields a
        /// send does.
        /// </summary>
        [Fact]
        public void ConsultaPorRpsLevaOPrestadorEORpsELeANota()
        {
            var nfse = NotaTeste.Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.SigCorp_2_04, Resposta))
            {
                new ConsultaNFSe().Consultar(nfse, CertificadoTeste.Certificado(), UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);

                var consulta = Documento(servico.Pedidos.Single());
                Assert.Equal("ConsultarNfseRpsEnvio", consulta.DocumentElement.LocalName);
                // The first Numero and Cnpj in the ABRASF namespace are the RPS number 55 and the
                // provider's CNPJ.
                Assert.Equal("55", consulta.GetElementsByTagName("Numero", Abrasf)[0].InnerText);
                Assert.Equal("61099008000141", consulta.GetElementsByTagName("Cnpj", Abrasf)[0].InnerText);
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("3030", nfse.NumeroNFSe);
                Assert.Equal("SIG-7", nfse.Codigo_Verificacao);
            }
        }

        /// <summary>
        /// The cancellation of invoice 3030 names it under IdentificacaoNfse with code 1 and is
        /// signed over the whole document. The reply's DataHora becomes DataCancelamento.
        /// </summary>
        [Fact]
        public void CancelamentoAssinadoVaiAoServicoEConfirmacaoCancelaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "3030";
            using (var servico = new ServicoMunicipalLocal(Provedor.SigCorp_2_04, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                var pedido = Documento(servico.Pedidos.Single());
                var inf = (XmlElement)pedido.GetElementsByTagName("InfPedidoCancelamento", Abrasf)[0];
                Assert.Equal("3030", inf["IdentificacaoNfse", Abrasf]["Numero", Abrasf].InnerText);
                Assert.Equal("1", inf["CodigoCancelamento", Abrasf].InnerText);
                var assinatura = new SignedXml(pedido);
                assinatura.LoadXml((XmlElement)pedido.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                Assert.Equal(new DateTime(2026, 12, 11, 10, 0, 0), nfse.DataCancelamento);
            }
        }
    }
}
