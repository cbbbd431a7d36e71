/*
 * Drives a query by RPS for the Ginfes_1_0 provider over HTTPS. A plain local service supplies a
 * URL, the services file is rewritten to point that URL at a local TLS endpoint, and the endpoint
 * records the request body and sends back a fixed SOAP answer. The endpoint replaces the
 * process-wide certificate check for as long as it lives. The Fabrica collection keeps other tests
 * from running while that check and the rewritten file are in place.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Authentication;
using System.Text;
using System.Threading.Tasks;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// Ginfes 3 (the SOAP service over HTTPS, its documents as text) through the factory: the
    /// invoice read back by the RPS.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaGinfesTests
    {
        private const string Resposta =
            "<ns2:ConsultarNfseResposta xmlns:ns2=\"http://www.ginfes.com.br/servico_consultar_nfse_resposta_v03.xsd\" xmlns:t=\"http://www.ginfes.com.br/tipos_v03.xsd\">" +
            "<ns2:CompNfse><t:Nfse><t:InfNfse><t:Numero>3107</t:Numero><t:CodigoVerificacao>GF-9</t:CodigoVerificacao>" +
            "<t:Servico><t:Valores><t:ValorServicos>1000.00</t:ValorServicos></t:Valores></t:Servico>" +
            "</t:InfNfse></t:Nfse></ns2:CompNfse></ns2:ConsultarNfseResposta>";

        [Fact]
        public void NotaDoRpsSemTomadorGuardaSeuNumero()
        {
            var nfse = NotaTeste.Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.Ginfes_1_0, corpo => ""))
            using (var https = new ServicoHttpsLocal(CertificadoTeste.Certificado(), ServicoMunicipalLocal.Envelope(
                "<ns1:ConsultarNfsePorRpsV3Response xmlns:ns1=\"http://producao.ginfes.com.br\"><ns1:return>" +
                ServicoMunicipalLocal.Escapar(Resposta) + "</ns1:return></ns1:ConsultarNfsePorRpsV3Response>")))
            {
                // Every occurrence of the plain service's URL in
                // ServicoMunicipalLocal.ArquivoServicos becomes the HTTPS URL, so the provider's
                // calls reach ServicoHttpsLocal. This has to happen before Consultar runs.
                File.WriteAllText(ServicoMunicipalLocal.ArquivoServicos, File.ReadAllText(ServicoMunicipalLocal.ArquivoServicos).Replace(servico.Url, https.Url));

                new ConsultaNFSe().Consultar(nfse, CertificadoTeste.Certificado(), TipoServicoNFSe.Servico_consultar_nfse_rps);

                Assert.Contains("ConsultarNfseRpsEnvio", https.Pedidos[0]);
                // The answer carries no taker, and the note is still taken up with number 3107 and
                // code GF-9.
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("3107", nfse.NumeroNFSe);
                Assert.Equal("GF-9", nfse.Codigo_Verificacao);
            }
        }

        /// <summary>One HTTPS endpoint on this machine that records each request and gives the same answer.</summary>
        private sealed class ServicoHttpsLocal : IDisposable
        {
            /// <summary>
            /// Port 0 lets the system choose a free port, which is read back from LocalEndpoint to
            /// build Url.
            /// </summary>
            private readonly TcpListener _listener = new TcpListener(IPAddress.Loopback, 0);
            /// <summary>
            /// Saves the process-wide callback so that Dispose can put it back.
            /// </summary>
            private readonly RemoteCertificateValidationCallback _validacao = ServicePointManager.ServerCertificateValidationCallback;
            public readonly List<string> Pedidos = new List<string>();
            public readonly string Url;

            public ServicoHttpsLocal(System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, string resposta)
            {
                _listener.Start();
                Url = "https://127.0.0.1:" + ((IPEndPoint)_listener.LocalEndpoint).Port + "/nfse";
                // Accepts any server certificate, so the client does not reject the test
                // certificate the endpoint presents.
                ServicePointManager.ServerCertificateValidationCallback = (s, c, ch, e) => true;
                Task.Run(() =>
                {
                    while (true)
                    {
                        TcpClient cliente;
                        // Stop in Dispose makes AcceptTcpClient throw, which ends the loop and the
                        // task.
                        try { cliente = _listener.AcceptTcpClient(); }
                        catch (Exception) { return; }
                        using (cliente)
                        using (var ssl = new SslStream(cliente.GetStream()))
                        {
                            // Uses TLS 1.2 only, asks for no client certificate and does no
                            // revocation check.
                            ssl.AuthenticateAsServer(certificado, false, SslProtocols.Tls12, false);
                            var leitor = new StreamReader(ssl, Encoding.UTF8);
                            int tamanho = 0;
                            string linha;
                            // Header lines are read up to the blank line. Content-Length: is 15
                            // characters long, so the rest of that line is the body size; the size
                            // stays 0 if the header is missing.
                            while (!string.IsNullOrEmpty(linha = leitor.ReadLine()))
                                if (linha.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase))
                                    tamanho = int.Parse(linha.Substring(15).Trim());
                            var corpo = new char[tamanho];
                            int lidos = 0;
                            // Reads until the declared size is reached or the stream ends, keeping
                            // whatever arrived.
                            while (lidos < tamanho)
                            {
                                int n = leitor.Read(corpo, lidos, tamanho - lidos);
                                if (n <= 0) break;
                                lidos += n;
                            }
                            // The lock is taken because the list is filled on the background task
                            // while the test reads it.
                            lock (Pedidos) Pedidos.Add(new string(corpo, 0, lidos));
                            var bytes = Encoding.UTF8.GetBytes(resposta);
                            // Content-Length counts the UTF-8 bytes of the answer, and Connection:
                            // close ends each exchange, so every request comes on its own
                            // connection.
                            var cabecalho = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK\r\nContent-Type: text/xml; charset=utf-8\r\nContent-Length: " + bytes.Length + "\r\nConnection: close\r\n\r\n");
                            ssl.Write(cabecalho);
                            ssl.Write(bytes);
                            ssl.Flush();
                        }
                    }
                });
            }

            public void Dispose()
            {
                _listener.Stop();
                ServicePointManager.ServerCertificateValidationCallback = _validacao;
            }
        }
    }
}
