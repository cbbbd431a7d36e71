// Plain stand-in for Hangfire.Core (does not restore on net48 here): the recurring jobs of this
// process, by id, each with the next time it is due; each change also goes to the SQL Server
// storage, from which the first server of the process reads them back.
using System;
using System.Collections.Generic;
using System.Linq;
using NCrontab;

namespace Hangfire
{
    internal class RecurringJob
    {
        public RecurringJob(string id, Job job, string cron, CrontabSchedule agenda, TimeZoneInfo fuso)
        {
            Id = id;
            Job = job;
            Cron = cron;
            Agenda = agenda;
            Fuso = fuso;
            ProximaExecucao = Proxima(DateTime.UtcNow);
        }

        public string Id { get; }
        public Job Job { get; }
        public string Cron { get; }
        public CrontabSchedule Agenda { get; }
        public TimeZoneInfo Fuso { get; }

        /// <summary>
        /// Next time (UTC) the job is due.
        /// </summary>
        public DateTime ProximaExecucao { get; set; }

        /// <summary>
        /// The first occurrence of the schedule after the given UTC time, read in the job's zone.
        /// </summary>
        public DateTime Proxima(DateTime depoisUtc)
        {
            var local = TimeZoneInfo.ConvertTimeFromUtc(depoisUtc, Fuso);
            var proxima = DateTime.SpecifyKind(Agenda.GetNextOccurrence(local), DateTimeKind.Unspecified);
            // A time skipped by a daylight-saving change runs at the first valid time after it
            while (Fuso.IsInvalidTime(proxima))
                proxima = proxima.AddMinutes(1);
            return TimeZoneInfo.ConvertTimeToUtc(proxima, Fuso);
        }
    }

    internal static class RecurringJobStorage
    {
        private static readonly Dictionary<string, RecurringJob> _jobs = new Dictionary<string, RecurringJob>(StringComparer.Ordinal);

        public static void AddOrUpdate(RecurringJob job)
        {
            lock (_jobs) _jobs[job.Id] = job;
            SqlServerStorage.Gravar(job);
        }

        public static void Remove(string id)
        {
            if (id == null) return;
            lock (_jobs) _jobs.Remove(id);
            SqlServerStorage.Remover(id);
        }

        /// <summary>
        /// Takes in the jobs of the storage that this process has not registered itself.
        /// </summary>
        public static void Carregar()
        {
            var gravados = SqlServerStorage.Ler();
            lock (_jobs)
                foreach (var job in gravados)
                    if (!_jobs.ContainsKey(job.Id))
                        _jobs[job.Id] = job;
        }

        /// <summary>
        /// The jobs due at the given UTC time; each is moved on to its next occurrence.
        /// </summary>
        public static List<RecurringJob> Vencidos(DateTime agoraUtc)
        {
            lock (_jobs)
            {
                var vencidos = _jobs.Values.Where(j => j.ProximaExecucao <= agoraUtc).ToList();
                foreach (var job in vencidos)
                    job.ProximaExecucao = job.Proxima(agoraUtc);
                return vencidos;
            }
        }
    }
}
