/*
 * Drives the provider's cancellation end to end. Cancelar reserves a free port, points both
 * service URLs at it and serves one request with HttpListener on a background task; that task
 * keeps the posted body and answers with a SOAP envelope carrying the test's XML as escaped text.
 * After the cancellation call returns, the inner request document is pulled out of the captured
 * body and returned for assertions. The two tests cover the signed request with a confirmed
 * cancellation, and an error message that puts the note into nonconformity.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// Cancellation of an ABRASF 1.0 provider (Publica) against a service on this machine that
    /// records the request and gives the answer the test sets.
    /// </summary>
    public class CancelamentoPublicaTests
    {
        /// <summary>
        /// A confirmed answer: its DataHora is the value the success test expects to find as the
        /// cancellation date.
        /// </summary>
        private const string Sucesso =
            "<CancelarNfseResposta xmlns=\"http://www.publica.inf.br\"><Cancelamento><Confirmacao Id=\"K1\">" +
            "<InfConfirmacaoCancelamento><Sucesso>true</Sucesso><DataHora>2026-12-10T09:30:00</DataHora></InfConfirmacaoCancelamento>" +
            "</Confirmacao></Cancelamento></CancelarNfseResposta>";

        private const string Erro =
            "<CancelarNfseResposta xmlns=\"http://www.publica.inf.br\"><ListaMensagemRetorno><MensagemRetorno>" +
            "<Codigo>E145</Codigo><Mensagem>NFS-e inexistente</Mensagem><Correcao>Informe o numero correto</Correcao>" +
            "</MensagemRetorno></ListaMensagemRetorno></CancelarNfseResposta>";

        [Fact]
        public void PedidoAssinadoVaiAoServicoEConfirmacaoCancelaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = Nota();

            var pedido = Cancelar(nfse, certificado, Sucesso);

            var inf = (XmlElement)pedido.GetElementsByTagName("InfPedidoCancelamento")[0];
            // The asserted Id is "C" followed by NumeroNFSe, so note number 123 gives "C123".
            Assert.Equal("C123", inf.GetAttribute("Id"));
            Assert.Equal("2", inf["CodigoCancelamento"].InnerText);
            Assert.Equal("123", inf["IdentificacaoNfse"]["Numero"].InnerText);
            Assert.Equal("61099008000141", inf["IdentificacaoNfse"]["Cnpj"].InnerText);
            Assert.Equal("4118501", inf["IdentificacaoNfse"]["CodigoMunicipio"].InnerText);
            var assinatura = new SignedXml(pedido);
            assinatura.LoadXml((XmlElement)pedido.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
            // true checks only the signature value, since the self-signed certificate has no
            // chain.
            Assert.True(assinatura.CheckSignature(certificado, true));

            Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
            Assert.Equal(new DateTime(2026, 12, 10, 9, 30, 0), nfse.DataCancelamento);
        }

        [Fact]
        public void MensagemDeErroDoServicoDeixaANotaEmInconformidade()
        {
            var nfse = Nota();

            Cancelar(nfse, CertificadoTeste.Certificado(), Erro);

            Assert.Equal(TipoSituacaoNFSe.Inconformidade, nfse.Situacao);
            // The expected text joins Codigo, Mensagem and Correcao from the error answer with " |
            // " separators.
            Assert.Equal("Erro:E145 | Mensagem:NFS-e inexistente | Correção:Informe o numero correto", nfse.SituacaoInfo);
        }

        private static CAD_NFSe Nota()
        {
            return new CAD_NFSe
            {
                NumeroNota = "55",
                CodEmpresas = 1,
                NumeroNFSe = "123",
                CodigoCancelamento = 2,
                Emi_CPF_CNPJ = "61099008000141",
                Emi_Inscricao_Municipal = "12345",
                Emi_Cod_MunicipioIBGE = 4118501,
            };
        }

        /// <summary>Runs the provider's cancellation and gives back the request document the service got.</summary>
        private static XmlDocument Cancelar(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, string resposta)
        {
            var porta = PortaLivre();
            var url = $"http://127.0.0.1:{porta}/publica";
            var servico = new SIS_ServicoNFSe { Provedor = Provedor.Publica_1_0, URLRecepcionarLoteRPS = url, URLCancelarNfse = url };

            using (var listener = new HttpListener())
            {
                listener.Prefixes.Add($"http://127.0.0.1:{porta}/");
                listener.Start();
                // GetContext blocks on the background task until the cancellation call posts its
                // request, and only that one request is served.
                var recebido = Task.Run(() =>
                {
                    var contexto = listener.GetContext();
                    string corpo;
                    using (var leitor = new StreamReader(contexto.Request.InputStream, Encoding.UTF8))
                        corpo = leitor.ReadToEnd();
                    var envelope = "<s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\"><s:Body>" +
                                   "<CancelarNfseResponse xmlns=\"http://service.nfse.integracao.ws.publica/\"><CancelarNfseResult>" +
                                   SecurityElement(resposta) + "</CancelarNfseResult></CancelarNfseResponse></s:Body></s:Envelope>";
                    var bytes = Encoding.UTF8.GetBytes(envelope);
                    contexto.Response.ContentType = "text/xml; charset=utf-8";
                    contexto.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    contexto.Response.Close();
                    return corpo;
                });

                new Publica_1_0.CancelarNFSe(servico).Cancelar_NFSe(nfse, certificado, Pastas());

                var soap = new XmlDocument();
                // Result waits for the listener task; the cancellation call has already returned
                // by this point.
                soap.LoadXml(recebido.Result);
                var pedido = new XmlDocument { PreserveWhitespace = true };
                // The request XML travels as the text of an element named XML in the SOAP body;
                // whitespace is preserved so its signature still verifies.
                pedido.LoadXml(soap.GetElementsByTagName("XML")[0].InnerText);
                return pedido;
            }
        }

        /// <summary>
        /// Escape turns &lt;, &gt;, &amp;, quotes and apostrophes into entities.
        /// </summary>
        private static string SecurityElement(string texto) => System.Security.SecurityElement.Escape(texto);

        private static int PortaLivre()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            var porta = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return porta;
        }

        /// <summary>The program's folders under a temporary base (its constructor needs a web request to map them).</summary>
        private static Path_Arquivos Pastas()
        {
            var baseDir = Path.Combine(Path.GetTempPath(), "nfse_testes_" + Guid.NewGuid().ToString("N"));
            // GetUninitializedObject skips the constructor, so the private fields "path" and
            // "anoMes" are set by reflection and those names must match the class's fields.
            var pastas = (Path_Arquivos)FormatterServices.GetUninitializedObject(typeof(Path_Arquivos));
            // Example: December 2026 gives "202612".
            var anoMes = DateTime.Now.ToString("yyyyMM");
            typeof(Path_Arquivos).GetField("path", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(pastas, baseDir);
            typeof(Path_Arquivos).GetField("anoMes", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(pastas, anoMes);
            // The folder tree is created in advance under the same month string handed to the
            // object.
            Directory.CreateDirectory(Path.Combine(baseDir, "Distribuicao", anoMes, "Canceladas"));
            return pastas;
        }
    }
}
