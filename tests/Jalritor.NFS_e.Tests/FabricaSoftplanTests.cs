/*
 * Tests the Softplan provider, a REST service reached with a bearer token. Every run first posts a
 * password-grant token request; the signed XML note or cancellation is then posted as Pedidos[1].
 * The answer functions route by body: the token form gets Token, the note post gets Nota, and the
 * follow-up lookups are counted. A counter makes the first lookup return the JSON id and number,
 * and later ones the note. The tests check the posted fields, the signature, the GET paths, and
 * what ends up in the invoice, including an error answer read as Inconformidade.
 */
using System.Linq;
using System.Security.Cryptography.Xml;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// Softplan (a REST service behind an access token; the note signed whole by its own
    /// XMLDSIG rule) through the factory: the token asked for with the client's credentials, the
    /// signed note posted under it, the lot and the invoice read back, and the signed
    /// cancellation.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaSoftplanTests
    {
        /// <summary>
        /// Configuration fragment for the token endpoint and client credentials. The client id and
        /// secret must come back at the end of the token request body.
        /// </summary>
        private const string Configuracao = "<URLGeradorToken>{Url}/token</URLGeradorToken><Client_ID>cliente</Client_ID><Client_Secret>segredo</Client_Secret>";
        private const string Token = "{\"access_token\":\"TK-1\",\"token_type\":\"bearer\"}";
        /// <summary>
        /// Note answer. Its codigoVerificacao becomes Codigo_Verificacao and its dadosAdicionais
        /// becomes OutrasInformacoes.
        /// </summary>
        private const string Nota = "<xmlNfpse><numeroSerie>1</numeroSerie><codigoVerificacao>SP-CV</codigoVerificacao><dataEmissao>2026-12-10</dataEmissao>" +
                                    "<dadosAdicionais>Consulte em exemplo</dadosAdicionais></xmlNfpse>";

        /// <summary>
        /// Adds the Softplan fields to the shared test note. The AEDF goes out as numeroAEDF when
        /// sending and as nuAedf when cancelling; the CFPS goes out as cfps.
        /// </summary>
        private static CAD_NFSe NotaSoftplan()
        {
            var nfse = NotaTeste.Nota();
            nfse.TokenNFSeEmpresa = "AEDF-9";
            nfse.CFPSMunicipio = "9201";
            nfse.Cli_Estado = "PR";
            nfse.Emi_Estado = "PR";
            return nfse;
        }

        private static XmlDocument Documento(string corpo)
        {
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(corpo);
            return doc;
        }

        /// <summary>
        /// Checks the signature found in the posted document against the test certificate's key
        /// only, without validating the certificate chain.
        /// </summary>
        private static bool AssinaturaConfere(XmlDocument doc, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado)
        {
            var assinatura = new SignedXml(doc);
            assinatura.LoadXml((XmlElement)doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
            return assinatura.CheckSignature(certificado, true);
        }

        [Fact]
        public void NotaAssinadaVaiComOTokenELoteENotaVoltamParaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaSoftplan();
            int consultas = 0;
            // Trace: token form → Token; note post containing "<xmlProcessamentoNfpse" → Nota;
            // first other call, consultas 1 → JSON with Id 8800 and Numero 123; second, consultas
            // 2 → Nota. The GETs checked below go first by code SP-CV, then by id 8800.
            System.Func<string, string> resposta = corpo =>
            {
                if (corpo.StartsWith("grant_type=password")) return Token;
                if (corpo.Contains("<xmlProcessamentoNfpse")) return Nota;
                return ++consultas == 1 ? "{\"Id\":8800,\"Numero\":123}" : Nota;
            };
            using (var servico = new ServicoMunicipalLocal(Provedor.Softplan_1_0, resposta, "application/xml", Configuracao))
            {
                new EnvioNFSe().Transmitir(nfse, certificado);

                Assert.StartsWith("grant_type=password&username=usuario&password=", servico.Pedidos[0]);
                Assert.EndsWith("&client_id=cliente&client_secret=segredo", servico.Pedidos[0]);
                var envio = Documento(servico.Pedidos[1]);
                Assert.Equal("AEDF-9", envio.DocumentElement["numeroAEDF"].InnerText);
                Assert.Equal("9201", envio.DocumentElement["cfps"].InnerText);
                // The rate goes out as a fraction written with a dot, "0.02".
                Assert.Equal("0.02", envio.DocumentElement["itensServico"]["itemServico"]["aliquota"].InnerText);
                Assert.True(AssinaturaConfere(envio, certificado));
                // Only GET actions are compared. The first lookup uses the verification code from
                // the posted note's answer, the second uses the Id 8800 from the JSON.
                Assert.Equal(new[] { "GET /nfse/SP-CV/12345", "GET /nfse/8800/12345" }, servico.Acoes.Where(a => a.StartsWith("GET")).ToArray());

                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("SP-CV", nfse.Codigo_Verificacao);
                // The invoice number, 123, comes from the JSON lookup, not from the note XML.
                Assert.Equal("123", nfse.NumeroNFSe);
                Assert.Equal("Consulte em exemplo", nfse.OutrasInformacoes);
            }
        }

        [Fact]
        public void AliquotaFracionariaVaiSemArredondarAsCasasDoPercentual()
        {
            var nfse = NotaSoftplan();
            nfse.AliquotaISS = 2.5m;
            int consultas = 0;
            // Because of short-circuit evaluation, consultas is incremented only for bodies
            // without "<xmlProcessamentoNfpse". So the first lookup still gets the JSON and later
            // ones get the note, as in the test above.
            System.Func<string, string> resposta = corpo => corpo.StartsWith("grant_type=password") ? Token
                : corpo.Contains("<xmlProcessamentoNfpse") || ++consultas > 1 ? Nota : "{\"Id\":8800,\"Numero\":123}";
            using (var servico = new ServicoMunicipalLocal(Provedor.Softplan_1_0, resposta, "application/xml", Configuracao))
            {
                new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado());

                // A 2.5 percent rate becomes 0.025, keeping the third decimal instead of being
                // rounded to two places.
                Assert.Equal("0.025", Documento(servico.Pedidos[1]).DocumentElement["itensServico"]["itemServico"]["aliquota"].InnerText);
            }
        }

        /// <summary>
        /// Every call after the token gets a JSON error. Its status, error and message are combined
        /// into SituacaoInfo as "Erro: status - error Mensagem: message", and the note is marked
        /// Inconformidade.
        /// </summary>
        [Fact]
        public void ErroDoServicoFicaComoInconformidade()
        {
            var nfse = NotaSoftplan();
            System.Func<string, string> resposta = corpo => corpo.StartsWith("grant_type=password") ? Token
                : "{\"status\":\"400\",\"error\":\"Bad Request\",\"message\":\"AEDF invalida\"}";
            using (new ServicoMunicipalLocal(Provedor.Softplan_1_0, resposta, "application/json", Configuracao))
            {
                new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado());

                Assert.Equal(TipoSituacaoNFSe.Inconformidade, nfse.Situacao);
                Assert.Equal("Erro: 400 - Bad Request Mensagem: AEDF invalida", nfse.SituacaoInfo);
            }
        }

        [Fact]
        public void CancelamentoAssinadoVaiComOTokenECancelaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaSoftplan();
            nfse.NumeroNFSe = "123";
            nfse.Codigo_Verificacao = "SP-CV";
            System.Func<string, string> resposta = corpo => corpo.StartsWith("grant_type=password") ? Token
                : "<xmlNfpse><codigoVerificacao>SP-CV</codigoVerificacao><motivoCancelamento>Erro na emissao</motivoCancelamento>" +
                  "<dataCancelamento>2026-12-11T10:00:00</dataCancelamento></xmlNfpse>";
            using (var servico = new ServicoMunicipalLocal(Provedor.Softplan_1_0, resposta, "application/xml", Configuracao))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                // Pedidos[1] is the signed cancellation, because Pedidos[0] is always the token
                // request.
                var pedido = Documento(servico.Pedidos[1]);
                Assert.Equal("123", pedido.DocumentElement["nuNotaFiscal"].InnerText);
                Assert.Equal("AEDF-9", pedido.DocumentElement["nuAedf"].InnerText);
                Assert.True(AssinaturaConfere(pedido, certificado));

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                // The answer's codigoVerificacao becomes ProtocoloCancelamento, and its
                // dataCancelamento becomes DataCancelamento.
                Assert.Equal("SP-CV", nfse.ProtocoloCancelamento);
                Assert.Equal(new System.DateTime(2026, 12, 11, 10, 0, 0), nfse.DataCancelamento);
            }
        }
    }
}
