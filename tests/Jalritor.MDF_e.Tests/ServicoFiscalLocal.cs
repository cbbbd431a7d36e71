/*
 * Stands up a local HTTPS endpoint for the tests by taking over the process-wide default proxy.
 * The static constructor creates a signing authority and writes it into a temporary trust folder,
 * and the constructor starts a loopback listener and points WebRequest.DefaultWebProxy at it.
 * Aceitar hands each connection to Atender on its own task. Atender reads the tunnel request to
 * learn the host, does the TLS handshake with a per-host certificate from Certificado, reads one
 * HTTP request, records it in Pedidos and writes back the test's answer. Dispose stops the
 * listener and puts the earlier proxy back.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading.Tasks;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;

namespace Jalritor.MDF_e.Tests
{
    /// <summary>
    /// The fiscal web services (SEFAZ, EFD-Reinf) on this machine. The process's way out
    /// (WebRequest.DefaultWebProxy) becomes a proxy here that opens each tunnel to itself and
    /// answers as the host asked for, over TLS with a certificate of a test authority that this
    /// process's Mono trust store holds (XDG_CONFIG_HOME points at a temporary folder; set before
    /// the process's first TLS connection). Every request is recorded and answered by the
    /// function the test gives (request body in, SOAP answer out).
    /// </summary>
    internal sealed class ServicoFiscalLocal : IDisposable
    {
        /// <summary>
        /// One recorded request: the host comes from the tunnel line, the path from the request
        /// line inside TLS, and the body is decoded as UTF-8.
        /// </summary>
        public sealed class Pedido
        {
            public string Host, Caminho, Corpo;
        }

        /// <summary>
        /// One random source is shared by key generation, certificate serial numbers and PKCS#12
        /// encryption.
        /// </summary>
        private static readonly SecureRandom Aleatorio = new SecureRandom();
        private static readonly X509Name NomeAutoridade = new X509Name("CN=autoridade de teste");
        /// <summary>
        /// Static initializers run in textual order before the static constructor, so Aleatorio and
        /// NomeAutoridade already exist when Chaves() runs here, and the constructor below can use
        /// all three.
        /// </summary>
        private static readonly AsymmetricCipherKeyPair ChavesAutoridade = Chaves();

        static ServicoFiscalLocal()
        {
            // Gerar always names NomeAutoridade as issuer and signs with the authority's private
            // key, so this certificate is self-issued; servidor false makes it a CA and gives it
            // no alternative name.
            var autoridade = Gerar(NomeAutoridade, ChavesAutoridade.Public, null, false);
            // A new Guid (format "N", 32 hex digits without dashes) gives each process its own
            // folder, so parallel runs do not share a trust store.
            var pasta = Path.Combine(Path.GetTempPath(), "mono_confianca_" + Guid.NewGuid().ToString("N"));
            var confianca = Path.Combine(pasta, ".mono", "new-certs", "Trust");
            Directory.CreateDirectory(confianca);
            // Mono's TLS looks certificates up by OpenSSL's subject hash: the first four bytes
            // (little-endian) of the SHA-1 of the name's canonical form, which for one lower-case
            // UTF8String CN is its DER encoding without the outer SEQUENCE header.
            var nome = NomeAutoridade.GetEncoded();
            // Skipping two bytes drops the SEQUENCE tag and its one-byte short-form length, which
            // holds while the encoded content stays under 128 bytes.
            var sha1 = SHA1.Create().ComputeHash(nome, 2, nome.Length - 2);
            // Example: digest bytes 12 34 56 78 (hex) give 0x78563412, which is written as the
            // file name "78563412.0".
            var hash = (uint)(sha1[0] | sha1[1] << 8 | sha1[2] << 16 | sha1[3] << 24);
            File.WriteAllText(Path.Combine(confianca, hash.ToString("x8") + ".0"),
                "-----BEGIN CERTIFICATE-----\n" + Convert.ToBase64String(autoridade.GetEncoded(), Base64FormattingOptions.InsertLineBreaks) + "\n-----END CERTIFICATE-----\n");
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", pasta);
        }

        /// <summary>
        /// Port 0 lets the operating system pick a free loopback port; the constructor reads the
        /// chosen port back.
        /// </summary>
        private readonly TcpListener _escuta = new TcpListener(IPAddress.Loopback, 0);
        /// <summary>
        /// Field initializers run before the constructor body, so this holds the proxy that was
        /// active before the replacement, and Dispose restores it.
        /// </summary>
        private readonly IWebProxy _proxy = WebRequest.DefaultWebProxy;
        private readonly Func<Pedido, string> _resposta;
        private readonly Dictionary<string, X509Certificate2> _certificados = new Dictionary<string, X509Certificate2>();
        /// <summary>
        /// Connection tasks add to this list under a lock on the list itself; readers should take
        /// the same lock while connections may still arrive.
        /// </summary>
        public readonly List<Pedido> Pedidos = new List<Pedido>();

        public ServicoFiscalLocal(Func<Pedido, string> resposta)
        {
            _resposta = resposta;
            _escuta.Start();
            // HTTPS requests made through WebRequest now send a CONNECT to this listener instead
            // of going out to the real host.
            WebRequest.DefaultWebProxy = new WebProxy("http://127.0.0.1:" + ((IPEndPoint)_escuta.LocalEndpoint).Port);
            // The accept loop runs on the thread pool, so the constructor returns without waiting
            // for any connection.
            Task.Run(Aceitar);
        }

        /// <summary>Wraps an answer body in a SOAP 1.2 envelope.</summary>
        public static string Envelope(string corpo)
        {
            return "<soap:Envelope xmlns:soap=\"http://www.w3.org/2003/05/soap-envelope\"><soap:Body>" + corpo + "</soap:Body></soap:Envelope>";
        }

        private void Aceitar()
        {
            while (true)
            {
                TcpClient cliente;
                // AcceptTcpClient throws once Dispose stops the listener, and returning here ends
                // the loop.
                try { cliente = _escuta.AcceptTcpClient(); }
                catch (Exception) { return; }
                Task.Run(() =>
                {
                    // Each connection gets its own task; exceptions are swallowed so one failed
                    // exchange does not stop the others, and the using closes the socket after the
                    // single request it serves.
                    try { using (cliente) Atender(cliente.GetStream()); }
                    catch (Exception) { }
                });
            }
        }

        private void Atender(Stream fluxo)
        {
            var tunel = Cabecalho(fluxo);
            // Example: "CONNECT h:443 HTTP/1.1" splits to "h:443" and then to the host "h", which
            // selects the certificate.
            var host = tunel.Split(' ')[1].Split(':')[0];
            // The client only starts TLS after this reply, so it has to be written before the
            // handshake.
            Escrever(fluxo, "HTTP/1.1 200 Connection established\r\n\r\n");
            using (var tls = new SslStream(fluxo))
            {
                // No client certificate is requested, only TLS 1.2 is accepted, and revocation is
                // not checked; the certificate carries the requested host as its DNS name.
                tls.AuthenticateAsServer(Certificado(host), false, System.Security.Authentication.SslProtocols.Tls12, false);
                var cabecalho = Cabecalho(tls);
                // Without a Content-Length header the size stays 0 and the body is read as empty.
                int tamanho = 0;
                foreach (var linha in cabecalho.Split(new[] { "\r\n" }, StringSplitOptions.None))
                {
                    if (linha.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase))
                        tamanho = int.Parse(linha.Substring(15).Trim());
                    if (linha.StartsWith("Expect:", StringComparison.OrdinalIgnoreCase))
                        Escrever(tls, "HTTP/1.1 100 Continue\r\n\r\n");
                }
                var corpo = new byte[tamanho];
                for (int lidos = 0; lidos < tamanho;)
                    lidos += tls.Read(corpo, lidos, tamanho - lidos);
                // Example: the request line "POST /ws/x HTTP/1.1" gives the path "/ws/x".
                var pedido = new Pedido { Host = host, Caminho = cabecalho.Split(' ')[1], Corpo = Encoding.UTF8.GetString(corpo) };
                // The request is recorded before the test's function runs, so it is in the list
                // even if that function throws.
                lock (Pedidos) Pedidos.Add(pedido);
                var resposta = Encoding.UTF8.GetBytes(_resposta(pedido));
                // Content-Length counts the UTF-8 bytes rather than string characters, since
                // non-ASCII characters take more than one byte.
                Escrever(tls, "HTTP/1.1 200 OK\r\nContent-Type: application/soap+xml; charset=utf-8\r\nContent-Length: " + resposta.Length + "\r\nConnection: close\r\n\r\n");
                tls.Write(resposta, 0, resposta.Length);
                tls.Flush();
            }
        }

        private static string Cabecalho(Stream fluxo)
        {
            var texto = new StringBuilder();
            // Reading one byte at a time never consumes bytes past the blank line, so the body or
            // the TLS handshake that follows stays unread in the stream; each byte becomes one
            // char, so header text is taken as single-byte characters.
            while (!texto.ToString().EndsWith("\r\n\r\n"))
            {
                int b = fluxo.ReadByte();
                // A connection that closes before the blank line ends the exchange with an
                // exception, which the task in Aceitar swallows.
                if (b < 0) throw new EndOfStreamException();
                texto.Append((char)b);
            }
            return texto.ToString();
        }

        private static void Escrever(Stream fluxo, string texto)
        {
            var bytes = Encoding.ASCII.GetBytes(texto);
            fluxo.Write(bytes, 0, bytes.Length);
        }

        private X509Certificate2 Certificado(string host)
        {
            lock (_certificados)
            {
                // The lock makes concurrent connections to one host share a single certificate,
                // and a key pair is generated once per host.
                if (!_certificados.TryGetValue(host, out var certificado))
                {
                    var chaves = Chaves();
                    var emitido = Gerar(new X509Name("CN=" + host), chaves.Public, host, true);
                    var pfx = new Pkcs12StoreBuilder().Build();
                    pfx.SetKeyEntry("servidor", new AsymmetricKeyEntry(chaves.Private), new[] { new X509CertificateEntry(emitido) });
                    using (var bytes = new MemoryStream())
                    {
                        // Saving to PKCS#12 with a password and loading it back yields an
                        // X509Certificate2 that carries the private key SslStream needs to act as
                        // server.
                        pfx.Save(bytes, "teste".ToCharArray(), Aleatorio);
                        certificado = new X509Certificate2(bytes.ToArray(), "teste", X509KeyStorageFlags.Exportable);
                    }
                    _certificados[host] = certificado;
                }
                return certificado;
            }
        }

        private static AsymmetricCipherKeyPair Chaves()
        {
            var gerador = new RsaKeyPairGenerator();
            gerador.Init(new KeyGenerationParameters(Aleatorio, 2048));
            return gerador.GenerateKeyPair();
        }

        private static Org.BouncyCastle.X509.X509Certificate Gerar(X509Name nome, AsymmetricKeyParameter chave, string host, bool servidor)
        {
            var gerador = new X509V3CertificateGenerator();
            // A random 120-bit prime gives a positive serial that is unlikely to repeat between
            // certificates.
            gerador.SetSerialNumber(BigInteger.ProbablePrime(120, Aleatorio));
            gerador.SetIssuerDN(NomeAutoridade);
            gerador.SetSubjectDN(nome);
            // Validity runs from one day before now to two days after, which covers clock
            // differences and the length of a test run.
            gerador.SetNotBefore(DateTime.UtcNow.AddDays(-1));
            gerador.SetNotAfter(DateTime.UtcNow.AddDays(2));
            gerador.SetPublicKey(chave);
            // The extension is critical; servidor false marks a CA, while true marks an end
            // certificate.
            gerador.AddExtension(X509Extensions.BasicConstraints, true, new BasicConstraints(!servidor));
            if (servidor)
                gerador.AddExtension(X509Extensions.SubjectAlternativeName, false, new GeneralNames(new GeneralName(GeneralName.DnsName, host)));
            return gerador.Generate(new Asn1SignatureFactory("SHA256WITHRSA", ChavesAutoridade.Private, Aleatorio));
        }

        public void Dispose()
        {
            _escuta.Stop();
            // Restoring the proxy affects later requests; connections already being served go on
            // until their tasks end.
            WebRequest.DefaultWebProxy = _proxy;
        }
    }
}
