/*
 * Keeps one Hangfire background job server, stored in SQL Server, running inside an ASP.NET host
 * and stops it when the host shuts down. Start is guarded by a lock and the _started flag, so
 * repeated calls create only one server. Start registers the instance with HostingEnvironment, so
 * the host calls IRegisteredObject.Stop at shutdown. That call delegates to Stop, which disposes
 * the server and unregisters.
 */
using System;
using System.Web.Hosting;
using Hangfire;
using Hangfire.SqlServer;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.Conn;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire
{
    // registra e controla o start e shutdown do servidor hangfire.
    public class HangfireBootstrapper : IRegisteredObject
    {
        /// <summary>
        /// The constructor is private, so every caller shares this instance's flag and server.
        /// </summary>
        public static readonly HangfireBootstrapper Instance = new HangfireBootstrapper();

        private readonly object _lockObject = new object();
        private bool _started;

        private BackgroundJobServer _backgroundJobServer;

        private HangfireBootstrapper()
        {
        }

        public void Start(string servidorSQL, string bancoDados)
        {
            lock (_lockObject)
            {
                // Later calls return here until Stop clears the flag.
                if (_started) return;
                _started = true;

                HostingEnvironment.RegisterObject(this);

                // Storage queues are polled every 5 seconds, so a queued job can wait up to that
                // long before a worker picks it up.
                SqlServerStorageOptions options = new SqlServerStorageOptions { QueuePollInterval = TimeSpan.FromMilliseconds(5000)};
                GlobalConfiguration.Configuration.UseSqlServerStorage($"Server={servidorSQL};Database={bancoDados};User Id=Hangfire;Password=<HANGFIRE_PASSWORD>;", options);


                // This is created after the storage is configured, so the server uses that
                // storage.
                _backgroundJobServer = new BackgroundJobServer();
            }
        }

        public void Stop()
        {
            lock (_lockObject)
            {
                if (_backgroundJobServer != null)
                {
                    _backgroundJobServer.Dispose();
                }

                // Clearing the flag lets a later Start build a new server.
                _started = false;

                HostingEnvironment.UnregisterObject(this);
            }
        }

        // Implementa a interface IRegisteredObject.
        void IRegisteredObject.Stop(bool immediate)
        {
            Stop();
        }
    }
}
