using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

// One test at a time: run in parallel, these tests now and then bring the Mono test host down.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Jalritor.Integracoes.Tests
{
    /// <summary>
    /// An HTTP server on 127.0.0.1 that answers each request with the status and body a function
    /// picks from its method and path, and keeps every request it got.
    /// </summary>
    internal sealed class ServidorLocal : IDisposable
    {
        internal sealed class Requisicao
        {
            public string Metodo;
            public string Caminho;
            public NameValueCollection Cabecalhos;
            public string Corpo;
        }

        private readonly HttpListener listener = new HttpListener();
        public readonly List<Requisicao> Requisicoes = new List<Requisicao>();

        public ServidorLocal(Func<string, string, Tuple<int, string>> resposta) : this(0, resposta)
        {
        }

        /// <summary>
        /// On the given port, for code that takes its address from a setting (0 picks a free one).
        /// </summary>
        public ServidorLocal(int porta, Func<string, string, Tuple<int, string>> resposta)
        {
            if (porta == 0)
            {
                var socket = new TcpListener(IPAddress.Loopback, 0);
                socket.Start();
                porta = ((IPEndPoint)socket.LocalEndpoint).Port;
                socket.Stop();
            }

            Url = string.Format("http://127.0.0.1:{0}/", porta);
            listener.Prefixes.Add(Url);
            listener.Start();
            new Thread(() =>
            {
                while (listener.IsListening)
                {
                    HttpListenerContext contexto;
                    try { contexto = listener.GetContext(); } catch { return; }
                    var requisicao = new Requisicao { Metodo = contexto.Request.HttpMethod, Caminho = contexto.Request.Url.PathAndQuery, Cabecalhos = contexto.Request.Headers };
                    using (var leitor = new StreamReader(contexto.Request.InputStream)) requisicao.Corpo = leitor.ReadToEnd();
                    lock (Requisicoes) Requisicoes.Add(requisicao);

                    var escolhida = resposta(requisicao.Metodo, requisicao.Caminho);
                    var bytes = Encoding.UTF8.GetBytes(escolhida.Item2);
                    contexto.Response.StatusCode = escolhida.Item1;
                    contexto.Response.ContentType = "application/json; charset=utf-8";
                    contexto.Response.ContentLength64 = bytes.Length;
                    contexto.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    contexto.Response.Close();
                }
            }) { IsBackground = true }.Start();
        }

        public ServidorLocal(int status, string corpo) : this((metodo, caminho) => Tuple.Create(status, corpo))
        {
        }

        public string Url { get; private set; }

        public void Dispose()
        {
            listener.Close();
        }
    }
}
