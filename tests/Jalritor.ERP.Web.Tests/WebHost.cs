// Starts the web host (014_JalritorERPDominio/web/start.sh: FastCGI server behind nginx) on free
// 127.0.0.1 ports for the tests, on the SQL Server stand-in at dataSource when one is given, and
// stops it with SIGTERM so the script stops both servers. With a connection file, the host's files
// are served from a folder of links to them beside that file (start.sh's WEB_DIR).
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Threading;

namespace Jalritor.ERP.Web.Tests
{
    public sealed class WebHost : IDisposable
    {
        readonly Process process;
        readonly string pasta;
        public HttpClient Client { get; }

        public WebHost(string dataSource, Jalritor.Util.Conn.Connection conexao = null)
        {
            string script = FindScript();
            int port = SqlServer.Tests.SqlServerStub.FreePort(), fcgi = SqlServer.Tests.SqlServerStub.FreePort();
            var psi = new ProcessStartInfo("bash", "\"" + script + "\" " + port + " " + fcgi)
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            };
            if (dataSource != null)
                psi.EnvironmentVariables["ERP_DATA_SOURCE"] = dataSource;
            if (conexao != null)
            {
                pasta = Path.Combine(Path.GetTempPath(), "webhost-" + Guid.NewGuid().ToString("N"));
                string web = Path.GetDirectoryName(script);
                conexao.DiretorioConn = pasta;
                conexao.Write();
                using (var ln = Process.Start("ln", "-s \"" + web + "/bin\" \"" + web + "/Global.asax\" \"" + web + "/Web.config\" \"" + pasta + "\""))
                    ln.WaitForExit();
                psi.EnvironmentVariables["WEB_DIR"] = pasta;
            }
            process = Process.Start(psi);
            process.OutputDataReceived += (s, e) => { };
            process.ErrorDataReceived += (s, e) => { };
            process.BeginOutputReadLine();
            process.BeginErrorReadLine();
            Client = new HttpClient { BaseAddress = new Uri("http://127.0.0.1:" + port + "/"), Timeout = TimeSpan.FromSeconds(120) };
            var until = DateTime.UtcNow.AddSeconds(300); // the start makes the database when there is none
            while (true)
            {
                try
                {
                    // The first answer from ASP.NET (any status but nginx's 502) means the application started
                    using (var r = Client.GetAsync("api").Result)
                        if (r.StatusCode != HttpStatusCode.BadGateway) break;
                }
                catch (AggregateException) { }
                if (process.HasExited || DateTime.UtcNow > until)
                {
                    Dispose();
                    throw new InvalidOperationException("the web host did not answer: " + script);
                }
                Thread.Sleep(500);
            }
        }

        static string FindScript()
        {
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (dir != null)
            {
                string p = Path.Combine(dir.FullName, "014_JalritorERPDominio", "web", "start.sh");
                if (File.Exists(p)) return p;
                dir = dir.Parent;
            }
            throw new FileNotFoundException("014_JalritorERPDominio/web/start.sh not found");
        }

        public void Dispose()
        {
            Client.Dispose();
            try
            {
                if (!process.HasExited)
                {
                    using (var kill = Process.Start("kill", "-TERM " + process.Id)) kill.WaitForExit();
                    if (!process.WaitForExit(15000)) process.Kill();
                }
            }
            catch (InvalidOperationException) { }
            // rm leaves the linked folders' contents alone
            if (pasta != null)
                using (var rm = Process.Start("rm", "-rf \"" + pasta + "\"")) rm.WaitForExit();
        }
    }
}
