// Starts the Finnet exchange service's stand-in (stubs/Finnet) on a free 127.0.0.1 port with a temporary folder of
// mailboxes, for the bank remittance and return routine's tests.
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace Jalritor.ERP.Web.Tests
{
    public sealed class FinnetStub : IDisposable
    {
        public const string Usuario = "agroloja", Senha = "s3nha";
        readonly Process process;
        public string Url { get; }
        public string Pasta { get; }

        public FinnetStub()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            Url = "http://127.0.0.1:" + port + "/";
            Pasta = Path.Combine(Path.GetTempPath(), "finnet-" + Guid.NewGuid().ToString("N"));
            string dll = Path.Combine(Path.GetDirectoryName(SqlServer.Tests.SqlServerStub.FindStubDll()), "..", "..", "..", "Finnet", "bin", "Debug", "Finnet.dll");
            process = Process.Start(new ProcessStartInfo("dotnet", $"\"{dll}\" --port {port} --data \"{Pasta}\" --user {Usuario} --password {Senha}")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            });
            var ready = new ManualResetEventSlim();
            process.OutputDataReceived += (s, e) => { if (e.Data != null && e.Data.Contains("listening")) ready.Set(); };
            process.ErrorDataReceived += (s, e) => { };
            process.BeginOutputReadLine();
            process.BeginErrorReadLine();
            if (!ready.Wait(TimeSpan.FromSeconds(60)))
            {
                Dispose();
                throw new InvalidOperationException("the Finnet stand-in did not start: " + dll);
            }
        }

        public void Dispose()
        {
            try { if (!process.HasExited) { process.Kill(); process.WaitForExit(5000); } } catch (InvalidOperationException) { }
            try { Directory.Delete(Pasta, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
        }
    }
}
