// Stand-in for SQL Server: a TDS 7.4 listener on 127.0.0.1 whose T-SQL runs on SQLite files.
// Usage: dotnet SqlServer.dll --port 1433 --data ./sqldata
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlServerStandIn
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            int port = 1433;
            string data = "sqldata";
            bool quiet = false;
            for (int i = 0; i < args.Length; i++)
            {
                switch (args[i])
                {
                    case "--port": port = int.Parse(args[++i]); break;
                    case "--data": data = args[++i]; break;
                    case "--quiet": quiet = true; break;
                    default:
                        Console.Error.WriteLine("usage: SqlServer --port N --data DIR [--quiet]");
                        return 2;
                }
            }
            Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
            Log.Quiet = quiet;
            var server = new Server(Path.GetFullPath(data));
            // This listener accepts connections only on the loopback address, unlike SQL Server,
            // which can accept TCP connections on the machine's other network interfaces.
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," + ((IPEndPoint)listener.LocalEndpoint).Port + " data " + server.DataDir);
            Console.Out.Flush();
            int spid = 50;
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                client.NoDelay = true;
                int id = Interlocked.Increment(ref spid);
                var t = new Thread(() =>
                {
                    try { new TdsConnection(client, server, id).Run(); }
                    catch (Exception ex) { Log.Write(id, "connection ended: " + ex.Message); }
                    finally { client.Close(); }
                });
                t.IsBackground = true;
                t.Start();
            }
        }
    }

    public static class Log
    {
        public static bool Quiet;
        static readonly object Lock = new object();

        public static void Write(int spid, string text)
        {
            if (Quiet) return;
            lock (Lock)
            {
                Console.WriteLine("[" + spid + "] " + text);
                Console.Out.Flush();
            }
        }
    }
}
