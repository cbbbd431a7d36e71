/*
 * Serves one fixed answer to any number of requests on a loopback port. A background thread
 * started in the constructor does the serving, and Dispose stops it. The thread stores the path
 * with its query, the headers and the body before it writes the response, so a client that has its
 * answer can already read the fields of that request.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Jalritor.Util.API.Tests
{
    /// <summary>
    /// An HTTP server on 127.0.0.1 that answers every request with one status and body, and keeps
    /// the last request's path, headers and body.
    /// </summary>
    internal sealed class ServidorLocal : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();
        private readonly Thread thread;

        /// <summary>
        /// These fields are overwritten by every request; they are public so tests can read them
        /// after the call returns.
        /// </summary>
        public string Path;
        public NameValueCollection Headers;
        public string Body;

        public ServidorLocal(int status, string resposta, int porta = 0)
        {
            // A port of 0 or less picks a free port. A fixed port serves clients whose address is
            // set elsewhere, as in the portal tests.
            Porta = porta > 0 ? porta : PortaLivre();
            Url = string.Format("http://127.0.0.1:{0}/", Porta);
            listener.Prefixes.Add(Url);
            listener.Start();
            thread = new Thread(() =>
            {
                while (listener.IsListening)
                {
                    HttpListenerContext contexto;
                    // Dispose closes the listener, which makes GetContext throw and ends the loop.
                    try { contexto = listener.GetContext(); } catch { return; }
                    Path = contexto.Request.Url.PathAndQuery;
                    Headers = contexto.Request.Headers;
                    using (var leitor = new StreamReader(contexto.Request.InputStream)) Body = leitor.ReadToEnd();
                    var bytes = Encoding.UTF8.GetBytes(resposta);
                    contexto.Response.StatusCode = status;
                    contexto.Response.ContentType = "application/json; charset=utf-8";
                    // The content length is the UTF-8 byte count rather than the character count,
                    // so answers with accented text arrive whole.
                    contexto.Response.ContentLength64 = bytes.Length;
                    contexto.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    contexto.Response.Close();
                }
            }) { IsBackground = true };
            thread.Start();
        }

        public int Porta { get; private set; }
        public string Url { get; private set; }

        private static int PortaLivre()
        {
            // Binding port 0 lets the system choose a free port; the port is read and then
            // released so HttpListener can take it.
            var socket = new TcpListener(IPAddress.Loopback, 0);
            socket.Start();
            int porta = ((IPEndPoint)socket.LocalEndpoint).Port;
            socket.Stop();
            return porta;
        }

        public void Dispose()
        {
            listener.Close();
        }
    }
}
