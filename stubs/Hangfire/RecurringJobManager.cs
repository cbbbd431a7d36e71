// Plain stand-in for Hangfire.Core (does not restore on net48 here): registration of recurring
// jobs. A job is a method call whose arguments are evaluated and stored when it is registered;
// each run creates a new instance of the method's class and calls it with those arguments.
// Jobs are kept by id for the background job server of this process, and in the SQL Server
// storage when one is configured.
using System;
using System.Linq.Expressions;
using NCrontab;

namespace Hangfire
{
    public class RecurringJobOptions
    {
        /// <summary>
        /// Zone in which the cron expression is read (UTC unless set).
        /// </summary>
        public TimeZoneInfo TimeZone { get; set; } = TimeZoneInfo.Utc;
    }

    public class RecurringJobManager
    {
        public void AddOrUpdate(string recurringJobId, Expression<Action> methodCall, string cronExpression, TimeZoneInfo timeZone)
        {
            AddOrUpdate(recurringJobId, methodCall, cronExpression, new RecurringJobOptions { TimeZone = timeZone });
        }

        /// <summary>
        /// Registers the job under its id, replacing the one registered before under that id. An
        /// invalid cron expression throws CrontabException and registers nothing.
        /// </summary>
        public void AddOrUpdate(string recurringJobId, Expression<Action> methodCall, string cronExpression, RecurringJobOptions options)
        {
            if (string.IsNullOrWhiteSpace(recurringJobId)) throw new ArgumentNullException(nameof(recurringJobId));
            if (methodCall == null) throw new ArgumentNullException(nameof(methodCall));
            if (options == null) throw new ArgumentNullException(nameof(options));

            var agenda = Agenda(cronExpression);
            var job = new RecurringJob(recurringJobId, Job.FromExpression(methodCall), cronExpression, agenda, options.TimeZone ?? TimeZoneInfo.Utc);
            RecurringJobStorage.AddOrUpdate(job);
        }

        public void RemoveIfExists(string recurringJobId)
        {
            RecurringJobStorage.Remove(recurringJobId);
        }

        /// <summary>
        /// Five fields (minute to day of week), or six with the seconds first.
        /// </summary>
        internal static CrontabSchedule Agenda(string cronExpression)
        {
            if (cronExpression == null) throw new CrontabException("The cron expression is empty.");
            int campos = cronExpression.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries).Length;
            return CrontabSchedule.Parse(cronExpression, new CrontabSchedule.ParseOptions { IncludingSeconds = campos == 6 });
        }
    }

    /// <summary>
    /// Cron expressions for the usual schedules.
    /// </summary>
    public static class Cron
    {
        /// <summary>
        /// Every day at hour:minute.
        /// </summary>
        public static string Daily(int hour, int minute)
        {
            return string.Format("{0} {1} * * *", minute, hour);
        }
    }
}
