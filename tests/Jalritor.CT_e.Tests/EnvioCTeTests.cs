using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Web.Hosting;
using System.Xml;
using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.UtilCTe;
using Xunit;

namespace Jalritor.CT_e.Tests
{
    /// <summary>
    /// The CT-e (model 57) sent as the ERP sends it, inside a web request (the files go under the
    /// application's folder). The way out is a proxy on this machine that refuses every tunnel, so
    /// the send stops at the SOAP call and the host asked for is seen.
    /// </summary>
    [Collection("Saida")]
    public class EnvioCTeTests : IDisposable
    {
        private const string Cte = "http://www.portalfiscal.inf.br/cte";
        private readonly CultureInfo _cultura = CultureInfo.CurrentCulture;
        /// <summary>
        /// Kept so that Dispose can restore the default proxy, which the test replaces for the
        /// whole process.
        /// </summary>
        private readonly IWebProxy _proxy = WebRequest.DefaultWebProxy;
        /// <summary>
        /// A new folder for each test instance becomes the application root, so files the send
        /// saves are removed by the delete in Dispose.
        /// </summary>
        private readonly string _pasta = Path.Combine(Path.GetTempPath(), "cte_" + Guid.NewGuid().ToString("N"));

        public EnvioCTeTests()
        {
            CultureInfo.CurrentCulture = new CultureInfo("pt-BR");
            Directory.CreateDirectory(_pasta);
            // Gives the ASP.NET runtime an application without a web server: the physical root
            // with a trailing separator, the virtual root and the hosting data all point at
            // _pasta.
            AppDomain.CurrentDomain.SetData(".appPath", _pasta + Path.DirectorySeparatorChar);
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            AppDomain.CurrentDomain.SetData(".appDomain", "*");
            AppDomain.CurrentDomain.SetData(".hostingVirtualPath", "/");
            AppDomain.CurrentDomain.SetData(".hostingInstallDir", _pasta);
        }

        public void Dispose()
        {
            CultureInfo.CurrentCulture = _cultura;
            WebRequest.DefaultWebProxy = _proxy;
            // An IOException from files still open leaves the folder behind instead of failing the
            // test.
            try { Directory.Delete(_pasta, true); } catch (IOException) { }
        }

        /// <summary>
        /// A road CT-e of model 57 with a sender, a recipient identified by CPF, ICMS CST 00 and
        /// one cargo quantity. The assertions compare the generated XML with these values.
        /// </summary>
        private static CTe Conhecimento()
        {
            var cte = new CTe
            {
                Path_Salvar = "/dados",
                Ide_CodUFEmitente = 43,
                Ide_Ambiente = 2,
                Ide_ModeloDocumento = "57",
                Ide_Serie = 1,
                Ide_NumeroCTe = 1501,
                Ide_CFOP = "5353",
                Ide_NaturezaOperacao = "PRESTACAO DE SERVICO DE TRANSPORTE",
                Ide_DataHoraEmissao = new DateTime(2024, 3, 5, 10, 0, 0),
                Ide_VersaoProcesso = "1.0",
                Ide_CodigoMunicipioEnvio = 4305108,
                Ide_NomeMunicipioEnvio = "CAXIAS DO SUL",
                Ide_SiglaUFEnvio = "RS",
                Ide_Modal = 1,
                Ide_TipoServico = 0,
                Ide_TomadorPapel = 1,
                Ide_TipoTomador = 0,
                Ide_CodigoMunicipioInicio = 4305108,
                Ide_NomeMunicipioInicio = "CAXIAS DO SUL",
                Ide_SiglaUFInicio = "RS",
                Ide_CodigoMunicipioFim = 4314902,
                Ide_NomeMunicipioFim = "PORTO ALEGRE",
                Ide_SiglaUFFim = "RS",
                Emit_CNPJ = "61099008000141",
                Emit_InscricaoEstadual = "0290000000",
                Emit_NomeRazaoSocial = "TRANSPORTADORA TESTE LTDA",
                Emit_CodigoRegimeTributario = "3",
                Emit_Logradouro = "RUA UM",
                Emit_Numero = "10",
                Emit_Bairro = "CENTRO",
                Emit_CodMunicipio = 4305108,
                Emit_NomeMunicipio = "CAXIAS DO SUL",
                Emit_CEP = "95000000",
                Emit_SiglaUF = "RS",
                Rem_CNPJ = "11222333000181",
                Rem_InscricaoEstadual = "0960000000",
                Rem_NomeRazaoSocial = "REMETENTE TESTE SA",
                Rem_Logradouro = "AV DOIS",
                Rem_Numero = "200",
                Rem_Bairro = "CENTRO",
                Rem_CodMunicipio = 4305108,
                Rem_NomeMunicipio = "CAXIAS DO SUL",
                Rem_SiglaUF = "RS",
                Dest_CPF = "12345678909",
                Dest_NomeRazaoSocial = "DESTINATARIO TESTE",
                Dest_Logradouro = "RUA TRES",
                Dest_Bairro = "CENTRO",
                Dest_CodMunicipio = 4314902,
                Dest_NomeMunicipio = "PORTO ALEGRE",
                Dest_SiglaUF = "RS",
                PresServ_ValorTotal = 850m,
                PresServ_ValorAReceber = 850m,
                Icms_CST = "00",
                Icms_ValorBaseCalculo = 850m,
                Icms_Aliquota = 12m,
                Icms_Valor = 102m,
                Carga_ValorTotal = 25000m,
                Carga_ProdutoPredominante = "ADUBO",
                Rodo_RNTRC = "12345678"
            };
            // The value components, cargo quantities and carried NF-e keys are collections on the
            // entity, so they are added after the initializer.
            cte.PresServ_ValorPrestacao.Add(new CTeValorPrestacao { Nome = "FRETE PESO", Valor = 850m });
            cte.Carga_Quantidades.Add(new CTeCargaQuantidade { CodigoUnidade = "01", TipoMedida = "PESO BRUTO", Quantidade = 12500m });
            cte.Doc_NFe.Add(new CTeDocumentoNFe { Chave = "43240311222333000181550010000012341000012345" });
            return cte;
        }

        /// <summary>
        /// Answers the one request it gets with 502 and returns its first line.
        /// </summary>
        private static Task<string> ProxyQueRecusa(TcpListener escuta)
        {
            // Runs on a pool thread so that the test can go on and start the send while this task
            // waits for the connection.
            return Task.Run(() =>
            {
                using (var cliente = escuta.AcceptTcpClient())
                {
                    var fluxo = cliente.GetStream();
                    // Read gives up after 20 seconds with an IOException, so a client that never
                    // finishes its headers ends the task instead of leaving it hanging.
                    fluxo.ReadTimeout = 20000;
                    var pedido = new StringBuilder();
                    var buffer = new byte[4096];
                    // Reads until the blank line that ends the headers. A CONNECT has no body, so
                    // that is the whole request, and a zero-byte read means the client closed the
                    // connection first.
                    while (!pedido.ToString().Contains("\r\n\r\n"))
                    {
                        int lidos = fluxo.Read(buffer, 0, buffer.Length);
                        if (lidos == 0) break;
                        pedido.Append(Encoding.ASCII.GetString(buffer, 0, lidos));
                    }
                    // A reply to CONNECT that is not 2xx means no tunnel is opened. Connection:
                    // close and a zero Content-Length leave the client nothing more to wait for.
                    var resposta = Encoding.ASCII.GetBytes("HTTP/1.1 502 Bad Gateway\r\nContent-Length: 0\r\nConnection: close\r\n\r\n");
                    fluxo.Write(resposta, 0, resposta.Length);
                    // Only the first line is returned, for example CONNECT
                    // cte-homologacao.svrs.rs.gov.br:443 HTTP/1.1, which is what the test
                    // compares.
                    return pedido.ToString().Split('\r')[0];
                }
            });
        }

        /// <summary>
        /// The CT-e built from the entity is saved signed and sent to the state's synchronous
        /// authorisation service (RS: the SVRS test host); it holds the layout groups with the
        /// sender as taker, the cargo, the NF-e it carries and the road modal, its signature checks
        /// against the certificate and it passes the CT-e schema check. The refused call comes back
        /// in Motivo.
        /// </summary>
        [Fact]
        public async Task CTeAssinadoComOsGruposDoLeiauteEEnviadoAoAutorizador()
        {
            var certificado = CertificadoTeste.Certificado();
            // Port 0 lets the system choose a free port, which is read back from LocalEndpoint to
            // build the proxy address.
            var escuta = new TcpListener(IPAddress.Loopback, 0);
            escuta.Start();
            try
            {
                // HTTP requests in the process that use the default proxy now go to the listener,
                // with HTTPS arriving as a CONNECT. Because the setting is process-wide, the class
                // shares the Saida collection.
                WebRequest.DefaultWebProxy = new WebProxy("http://127.0.0.1:" + ((IPEndPoint)escuta.LocalEndpoint).Port);
                var pedido = ProxyQueRecusa(escuta);

                var envio = Task.Run(() =>
                {
                    // The context is set inside the task, on the thread that runs the send, so
                    // that the send runs as if inside a web request.
                    HttpContext.Current = new HttpContext(new SimpleWorkerRequest("default.aspx", "", new StringWriter()));
                    return new EnvioCTe().TransmitirCTe(Conhecimento(), certificado);
                });
                // A 60-second limit: if the send hangs, WhenAny returns the delay task instead,
                // and the test fails rather than blocking.
                Assert.Same(envio, await Task.WhenAny(envio, Task.Delay(60000)));
                var cte = await envio;

                Assert.StartsWith("Erro: ", cte.Motivo);
                // The proxy must have answered within five seconds, and Motivo is used as the
                // failure message so that the send's own error shows.
                Assert.True(pedido == await Task.WhenAny(pedido, Task.Delay(5000)), cte.Motivo);
                // For state 43 in test environment 2 the authorisation host is the SVRS test host
                // over HTTPS on port 443, which is why the request is a CONNECT.
                Assert.Equal("CONNECT cte-homologacao.svrs.rs.gov.br:443 HTTP/1.1", await pedido);

                // These 43 leading digits follow from the entity: state 43, emission 2403, the
                // emitter's CNPJ, model 57, series 001 and number 000001501, followed by further
                // digits. The last digit is not compared.
                Assert.StartsWith("4324036109900800014157001000001501105032401", cte.Ide_ChaveAcessoCTe);
                // Here XmlEnvio is the signed CT-e itself, rooted at CTe rather than in an
                // envelope, and whitespace stays as read so that the digest is checked over the
                // text that was signed.
                var doc = new XmlDocument { PreserveWhitespace = true };
                doc.LoadXml(cte.XmlEnvio);
                var ns = new XmlNamespaceManager(doc.NameTable);
                ns.AddNamespace("c", Cte);
                ns.AddNamespace("ds", SignedXml.XmlDsigNamespaceUrl);

                var inf = doc.SelectSingleNode("/c:CTe[@versao='4.00']/c:infCte", ns);
                Assert.Equal("CTe" + cte.Ide_ChaveAcessoCTe, inf.Attributes["Id"].Value);
                foreach (var grupo in new[] { "ide", "emit", "rem", "dest", "vPrest", "imp", "infCTeNorm/c:infCarga", "infCTeNorm/c:infModal/c:rodo", "infRespTec" })
                    Assert.NotNull(inf.SelectSingleNode("c:" + grupo, ns));
                Assert.Equal("57", inf.SelectSingleNode("c:ide/c:mod", ns).InnerText);
                Assert.Equal("0", inf.SelectSingleNode("c:ide/c:tpServ", ns).InnerText);
                Assert.Equal("1", inf.SelectSingleNode("c:ide/c:retira", ns).InnerText);
                // toma 0 marks the sender as the taker.
                Assert.Equal("0", inf.SelectSingleNode("c:ide/c:toma3/c:toma", ns).InnerText);
                Assert.Equal("11222333000181", inf.SelectSingleNode("c:rem/c:CNPJ", ns).InnerText);
                Assert.Equal("12345678909", inf.SelectSingleNode("c:dest/c:CPF", ns).InnerText);
                Assert.Equal("RS", inf.SelectSingleNode("c:dest/c:enderDest/c:UF", ns).InnerText);
                // Values are written with a point and fixed decimal places whatever the culture:
                // 102 becomes 102.00 and 12500 becomes 12500.0000.
                Assert.Equal("102.00", inf.SelectSingleNode("c:imp/c:ICMS/c:ICMS00/c:vICMS", ns).InnerText);
                Assert.Equal("ADUBO", inf.SelectSingleNode("c:infCTeNorm/c:infCarga/c:proPred", ns).InnerText);
                Assert.Equal("01", inf.SelectSingleNode("c:infCTeNorm/c:infCarga/c:infQ/c:cUnid", ns).InnerText);
                Assert.Equal("12500.0000", inf.SelectSingleNode("c:infCTeNorm/c:infCarga/c:infQ/c:qCarga", ns).InnerText);
                Assert.Equal("43240311222333000181550010000012341000012345", inf.SelectSingleNode("c:infCTeNorm/c:infDoc/c:infNFe/c:chave", ns).InnerText);
                // The path also requires versaoModal 4.00 on the modal group.
                Assert.Equal("12345678", inf.SelectSingleNode("c:infCTeNorm/c:infModal[@versaoModal='4.00']/c:rodo/c:RNTRC", ns).InnerText);
                Assert.Contains("chCTe=" + cte.Ide_ChaveAcessoCTe, doc.SelectSingleNode("/c:CTe/c:infCTeSupl/c:qrCodCTe", ns).InnerText);

                var signed = new SignedXml(doc);
                signed.LoadXml((XmlElement)doc.SelectSingleNode("/c:CTe/ds:Signature", ns));
                // Passing true skips chain building, which the self-signed certificate would fail.
                Assert.True(signed.CheckSignature(certificado, true));

                ValidarXml_4_00.ValidarXMLEnvio(doc);
            }
            finally
            {
                // Stopping the listener in finally frees the port even when an assertion fails.
                escuta.Stop();
            }
        }
    }
}
