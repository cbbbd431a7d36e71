/*
 * Runs the Agili send, special-regime rule and cancellation through the factory. Requests reach
 * the local service as plain XML with no SOAP envelope, so each Pedidos entry loads straight into
 * an XmlDocument. Resposta tells the calls apart by the opening tag of the root element. Elemento
 * finds the first descendant with a given name in the Agili namespace. A send makes two requests,
 * the declaration and then the RPS query, and it fails before sending anything when no special
 * regime is set.
 */
using System;
using System.Linq;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// Agili 1.00 (plain XML posted to the service, the provider known by its token) through the
    /// factory: the declaration built from the invoice, the authenticity code and invoice read
    /// back by the RPS, the special-regime rule, and the cancellation request.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaAgileTests
    {
        private const string Ns = "http://www.agili.com.br/nfse_v_1.00.xsd";

        /// <summary>
        /// Matching on the tag with its bracket avoids matching the bare name elsewhere in a body.
        /// Any other body is answered as a cancellation.
        /// </summary>
        private static string Resposta(string corpo)
        {
            if (corpo.Contains("<GerarNfseEnvio"))
                return "<GerarNfseResposta xmlns=\"" + Ns + "\"><CodigoAutenticidade>AG-77</CodigoAutenticidade><DataEmissao>2026-12-10T09:31:00</DataEmissao></GerarNfseResposta>";
            if (corpo.Contains("<ConsultarNfseRpsEnvio"))
                return "<ConsultarNfseRpsResposta xmlns=\"" + Ns + "\"><Nfse><Numero>818</Numero><CodigoAutenticidade>AG-77</CodigoAutenticidade>" +
                       "<DadosTomador><IdentificacaoTomador><CpfCnpj><Cnpj>11222333000181</Cnpj></CpfCnpj></IdentificacaoTomador></DadosTomador>" +
                       "<ValorBaseCalculoISSQN>1000.00</ValorBaseCalculoISSQN><ValorISSQNCalculado>20.00</ValorISSQNCalculado></Nfse></ConsultarNfseRpsResposta>";
            return "<CancelarNfseResposta xmlns=\"" + Ns + "\"><DataHora>2026-12-11T10:00:00</DataHora></CancelarNfseResposta>";
        }

        /// <summary>
        /// Searches all descendants, not just children. A missing name yields null, so the caller's
        /// InnerText then throws.
        /// </summary>
        private static XmlElement Elemento(XmlNode pai, string nome) => (XmlElement)((XmlElement)pai).GetElementsByTagName(nome, Ns)[0];

        [Fact]
        public void DeclaracaoVaiAoServicoECodigoDeAutenticidadeENotaDoRpsVoltamParaANota()
        {
            var nfse = NotaTeste.Nota();
            // Regime 3 lets the send go through. It is sent as -3 under both
            // RegimeEspecialTributacao and ResponsavelISSQN.
            nfse.Emi_RegimeEspecialTributacao = "3";
            nfse.TokenNFSeEmpresa = "TOKEN-AG";
            using (var servico = new ServicoMunicipalLocal(Provedor.Agile_1_0, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado());

                Assert.Equal(2, servico.Pedidos.Count);
                var envio = new XmlDocument();
                envio.LoadXml(servico.Pedidos[0]);
                Assert.Equal("GerarNfseEnvio", envio.DocumentElement.LocalName);
                Assert.Equal("01", Elemento(envio.DocumentElement, "UnidadeGestora").InnerText);
                var declaracao = Elemento(envio.DocumentElement, "DeclaracaoPrestacaoServico");
                var rps = Elemento(declaracao, "IdentificacaoRps");
                // Both the values of IdentificacaoRps's children and their order are checked: RPS
                // number 55, then NF, then -2.
                Assert.Equal(new[] { "55", "NF", "-2" }, rps.ChildNodes.Cast<XmlNode>().Select(n => n.InnerText).ToArray());
                Assert.Equal("TOKEN-AG", Elemento(declaracao, "ChaveDigital").InnerText);
                Assert.Equal("61099008000141", Elemento(Elemento(declaracao, "IdentificacaoPrestador"), "Cnpj").InnerText);
                Assert.Equal("-3", Elemento(Elemento(declaracao, "RegimeEspecialTributacao"), "Codigo").InnerText);
                Assert.Equal("-3", Elemento(Elemento(declaracao, "ResponsavelISSQN"), "Codigo").InnerText);
                // The municipality code comes from the local service's Municipio.
                Assert.Equal(ServicoMunicipalLocal.Municipio.ToString(), Elemento(Elemento(declaracao, "MunicipioIncidencia"), "CodigoMunicipioIBGE").InnerText);
                Assert.Equal("01.07", Elemento(Elemento(declaracao, "ListaServico"), "ItemLei116").InnerText);

                var consulta = new XmlDocument();
                consulta.LoadXml(servico.Pedidos[1]);
                Assert.Equal("ConsultarNfseRpsEnvio", consulta.DocumentElement.LocalName);

                // The send's CodigoAutenticidade is stored as the protocol and DataEmissao as
                // DataRecebimento. The RPS query then sets number 818, the verification code, and
                // Ret_ValorIss 20 from ValorISSQNCalculado.
                Assert.Equal("AG-77", nfse.NumeroProtocolo);
                Assert.Equal(new DateTime(2026, 12, 10, 9, 31, 0), nfse.DataRecebimento);
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("818", nfse.NumeroNFSe);
                Assert.Equal("AG-77", nfse.Codigo_Verificacao);
                Assert.Equal(20m, nfse.Ret_ValorIss);
            }
        }

        /// <summary>
        /// The issuer gets a different registration, so the test fails if the issuer's value is
        /// sent for the taker.
        /// </summary>
        [Fact]
        public void TomadorVaiComSuaPropriaInscricaoEstadual()
        {
            var nfse = NotaTeste.Nota();
            nfse.Emi_RegimeEspecialTributacao = "3";
            nfse.Emi_Inscricao_Estadual = "9012345678";
            nfse.Cli_Inscricao_Estadual = "1122334455";
            using (var servico = new ServicoMunicipalLocal(Provedor.Agile_1_0, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado());

                var envio = new XmlDocument();
                envio.LoadXml(servico.Pedidos[0]);
                var tomador = Elemento(Elemento(envio.DocumentElement, "DeclaracaoPrestacaoServico"), "DadosTomador");
                Assert.Equal("1122334455", Elemento(tomador, "InscricaoEstadual").InnerText);
            }
        }

        /// <summary>
        /// Without a special regime, Transmitir throws an NFSeCustomException naming Regime
        /// Especial.
        /// </summary>
        [Fact]
        public void TributacaoMunicipalSemRegimeEspecialNadaEnvia()
        {
            var nfse = NotaTeste.Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.Agile_1_0, Resposta))
            {
                var erro = Assert.Throws<NFSeCustomException>(() => new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado()));

                Assert.Contains("Regime Especial", erro.Message);
                // No request was recorded, so the regime check runs before anything is sent.
                Assert.Empty(servico.Pedidos);
            }
        }

        /// <summary>
        /// Cancels invoice 818 with one CancelarNfseEnvio that carries the number and the company
        /// token as ChaveDigital.
        /// </summary>
        [Fact]
        public void CancelamentoPeloTokenVaiAoServicoECancelaANota()
        {
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "818";
            nfse.TokenNFSeEmpresa = "TOKEN-AG";
            using (var servico = new ServicoMunicipalLocal(Provedor.Agile_1_0, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, CertificadoTeste.Certificado());

                var pedido = new XmlDocument();
                pedido.LoadXml(servico.Pedidos.Single());
                Assert.Equal("CancelarNfseEnvio", pedido.DocumentElement.LocalName);
                var cancelamento = Elemento(pedido.DocumentElement, "PedidoCancelamento");
                Assert.Equal("818", Elemento(cancelamento, "Numero").InnerText);
                Assert.Equal("TOKEN-AG", Elemento(cancelamento, "ChaveDigital").InnerText);
                // The code 1 and the justification below are not set by this test.
                Assert.Equal("1", Elemento(cancelamento, "CodigoCancelamento").InnerText);
                Assert.Equal("Erro na emissao", Elemento(cancelamento, "JustificativaCancelamento").InnerText);

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                Assert.Equal(new DateTime(2026, 12, 11, 10, 0, 0), nfse.DataCancelamento);
            }
        }
    }
}
