// Starts the SQL Server stand-in (stubs/SqlServer) on a free 127.0.0.1 port with a temporary data folder,
// for tests that reach it through System.Data.SqlClient. Other test projects can copy or link this file.
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServer.Tests
{
    public sealed class SqlServerStub : IDisposable
    {
        readonly Process process;
        public int Port { get; }
        public string DataDir { get; }

        public SqlServerStub()
        {
            Port = FreePort();
            DataDir = Path.Combine(Path.GetTempPath(), "sqlstub-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(DataDir);
            try { process = Start(FindStubDll(), "--port " + Port + " --data \"" + DataDir + "\""); }
            catch { Dispose(); throw; }
        }

        /// <summary>A port of 127.0.0.1 that nothing listens on.</summary>
        public static int FreePort()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        /// <summary>Starts a stand-in's dll under dotnet and waits up to 60 s for the line saying it is listening.</summary>
        public static Process Start(string dll, string arguments)
        {
            var process = Process.Start(new ProcessStartInfo("dotnet", "\"" + dll + "\" " + arguments)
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
                try { process.Kill(); process.WaitForExit(5000); } catch (InvalidOperationException) { }
                throw new InvalidOperationException("the stand-in did not start: " + dll);
            }
            return process;
        }

        /// <summary>SQLSERVER_STUB_DLL, else stubs/SqlServer/bin/*/SqlServer.dll above the test's folder.</summary>
        public static string FindStubDll()
        {
            string env = Environment.GetEnvironmentVariable("SQLSERVER_STUB_DLL");
            if (!string.IsNullOrEmpty(env) && File.Exists(env)) return env;
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (dir != null)
            {
                string bin = Path.Combine(dir.FullName, "stubs", "SqlServer", "bin");
                if (Directory.Exists(bin))
                {
                    foreach (var cfg in new[] { "Release", "Debug" })
                    {
                        string p = Path.Combine(bin, cfg, "SqlServer.dll");
                        if (File.Exists(p)) return p;
                    }
                }
                dir = dir.Parent;
            }
            throw new FileNotFoundException("SqlServer.dll of stubs/SqlServer not found; build it or set SQLSERVER_STUB_DLL");
        }

        public string ConnectionString(string database = "master")
        {
            return "Persist Security Info=False;User ID=sa;Password=x;Initial Catalog=" + database + ";Data Source=127.0.0.1," + Port + ";Connection TimeOut=200";
        }

        public void Dispose()
        {
            // Pooled connections to this server would be handed to a later one on the same port.
            System.Data.SqlClient.SqlConnection.ClearAllPools();
            try { if (process != null && !process.HasExited) { process.Kill(); process.WaitForExit(5000); } } catch (InvalidOperationException) { }
            try { Directory.Delete(DataDir, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
        }
    }
}
