// Plain stand-in for Hangfire.Core (does not restore on net48 here): the server that runs the
// recurring jobs of this process when they are due, each on a thread-pool thread. Several
// servers in one process share one clock, so a job runs once per occurrence.
using System;
using System.Diagnostics;
using System.Threading;
using System.Threading.Tasks;

namespace Hangfire
{
    public class BackgroundJobServer : IDisposable
    {
        private static readonly object _lock = new object();
        private static int _servidores;
        private static Timer _relogio;
        private bool _parado;

        public BackgroundJobServer()
        {
            lock (_lock)
            {
                if (_servidores++ == 0)
                {
                    RecurringJobStorage.Carregar();
                    _relogio = new Timer(_ => Executar(), null, TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(1));
                }
            }
        }

        private static void Executar()
        {
            foreach (var job in RecurringJobStorage.Vencidos(DateTime.UtcNow))
            {
                Task.Run(() =>
                {
                    try
                    {
                        job.Job.Perform();
                    }
                    catch (Exception ex)
                    {
                        Trace.TraceError("Hangfire: recurring job '{0}' failed: {1}", job.Id, ex);
                    }
                });
            }
        }

        public void Dispose()
        {
            lock (_lock)
            {
                if (_parado) return;
                _parado = true;
                if (--_servidores == 0)
                {
                    _relogio.Dispose();
                    _relogio = null;
                }
            }
        }
    }
}
