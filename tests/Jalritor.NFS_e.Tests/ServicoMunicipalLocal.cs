using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Web;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// A municipal web service on this machine for the factory tests: every request is recorded and
    /// answered by the function the test gives (request body in, answer body out). The city is
    /// added to the services file shipped beside the program (ServicosNFSe.xml, put back as it was
    /// at the end) with every operation pointed at the service, and the program's NFS-e folders
    /// are mapped under a new temporary site, as on a fresh installation. A test may add settings
    /// to the entry (configuracao: more of its elements, {Url} standing for the service's address).
    /// </summary>
    internal sealed class ServicoMunicipalLocal : IDisposable
    {
        public const int Municipio = 4118501;

        private readonly HttpListener _listener = new HttpListener();
        private readonly Func<string, string> _resposta;
        private readonly CancellationTokenSource _fim = new CancellationTokenSource();
        public readonly List<string> Pedidos = new List<string>();
        public readonly List<string> Acoes = new List<string>();
        public readonly string Url;
        public readonly string PastaNFSe;
        private readonly string _enviado;

        public ServicoMunicipalLocal(Provedor provedor, Func<string, string> resposta, string contentType = "text/xml; charset=utf-8", string configuracao = "")
        {
            _resposta = resposta;
            int porta = PortaLivre();
            Url = $"http://127.0.0.1:{porta}/nfse";
            _listener.Prefixes.Add($"http://127.0.0.1:{porta}/");
            _listener.Start();
            Task.Run(() => Atender(contentType));

            _enviado = File.ReadAllText(ArquivoServicos);
            File.WriteAllText(ArquivoServicos, _enviado.Replace("</ServicosNFSe>",
                $"<ServicoNFSe CodMunicipioIBGE=\"{Municipio}\" Ambiente=\"2\" URLUnica=\"{Url}\"><Provedor>{provedor}</Provedor>" +
                "<Username>usuario</Username><Password>senha</Password><UnidadeGestora>01</UnidadeGestora>" + configuracao.Replace("{Url}", Url) + "</ServicoNFSe></ServicosNFSe>"));

            var raiz = Path.Combine(Path.GetTempPath(), "nfse_fabrica_" + Guid.NewGuid().ToString("N"));
            var site = Path.Combine(raiz, "site");
            PastaNFSe = Path.Combine(raiz, "NFSe");
            Directory.CreateDirectory(site);
            AppDomain.CurrentDomain.SetData(".appPath", site + Path.DirectorySeparatorChar);
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            HttpContext.Current = new HttpContext(new Requisicao(site));
        }

        /// <summary>The services file as shipped beside the program.</summary>
        public static string ArquivoServicos => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ServicosNFSe.ArquivoServicos);

        private void Atender(string contentType)
        {
            while (!_fim.IsCancellationRequested)
            {
                HttpListenerContext contexto;
                try { contexto = _listener.GetContext(); }
                catch (Exception) { return; }
                string corpo;
                using (var leitor = new StreamReader(contexto.Request.InputStream, Encoding.UTF8))
                    corpo = leitor.ReadToEnd();
                lock (Pedidos)
                {
                    Pedidos.Add(corpo);
                    Acoes.Add(contexto.Request.Headers["SOAPAction"] ?? contexto.Request.HttpMethod + " " + contexto.Request.Url.AbsolutePath);
                }
                string resposta;
                try { resposta = _resposta(corpo); }
                catch (Exception ex) { resposta = "<erro>" + System.Security.SecurityElement.Escape(ex.Message) + "</erro>"; }
                var bytes = Encoding.UTF8.GetBytes(resposta);
                contexto.Response.ContentType = contentType;
                contexto.Response.OutputStream.Write(bytes, 0, bytes.Length);
                contexto.Response.Close();
            }
        }

        /// <summary>Wraps an answer body in a SOAP 1.1 envelope.</summary>
        public static string Envelope(string corpo)
        {
            return "<s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\"><s:Body>" + corpo + "</s:Body></s:Envelope>";
        }

        public static string Escapar(string texto) => System.Security.SecurityElement.Escape(texto);

        public void Dispose()
        {
            _fim.Cancel();
            _listener.Close();
            HttpContext.Current = null;
            File.WriteAllText(ArquivoServicos, _enviado);
        }

        private static int PortaLivre()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            var porta = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return porta;
        }

        /// <summary>The web request the program's folder mapping (Server.MapPath) needs, rooted at the temporary site.</summary>
        private sealed class Requisicao : System.Web.Hosting.SimpleWorkerRequest
        {
            private readonly string _site;

            public Requisicao(string site) : base("/", site, "default.aspx", "", TextWriter.Null)
            {
                _site = site;
            }

            public override string MapPath(string virtualPath)
            {
                return Path.GetFullPath(Path.Combine(_site, (virtualPath ?? string.Empty).Replace('\\', '/').TrimStart('/', '~').TrimStart('/')));
            }
        }
    }
}
