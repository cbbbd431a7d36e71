// Starts the Finnet exchange service's stand-in (stubs/Finnet) on a free 127.0.0.1 port with a temporary folder of
// mailboxes, for the bank remittance and return routine's tests.
using System;
using System.Diagnostics;
using System.IO;
using SqlServer.Tests;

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
            int port = SqlServerStub.FreePort();
            Url = "http://127.0.0.1:" + port + "/";
            Pasta = Path.Combine(Path.GetTempPath(), "finnet-" + Guid.NewGuid().ToString("N"));
            string dll = Path.Combine(Path.GetDirectoryName(SqlServerStub.FindStubDll()), "..", "..", "..", "Finnet", "bin", "Debug", "Finnet.dll");
            process = SqlServerStub.Start(dll, $"--port {port} --data \"{Pasta}\" --user {Usuario} --password {Senha}");
        }

        public void Dispose()
        {
            try { if (!process.HasExited) { process.Kill(); process.WaitForExit(5000); } } catch (InvalidOperationException) { }
            try { Directory.Delete(Pasta, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
        }
    }
}
