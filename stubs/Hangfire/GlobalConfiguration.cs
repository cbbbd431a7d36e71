// Plain stand-in for Hangfire.Core and Hangfire.SqlServer (Hangfire.Core does not restore on net48
// here): the global configuration and its SQL Server storage setting. The stand-in keeps the
// recurring jobs in the memory of this process; the connection string is only kept.
using System;
using Hangfire.SqlServer;

namespace Hangfire
{
    public interface IGlobalConfiguration
    {
    }

    public class GlobalConfiguration : IGlobalConfiguration
    {
        public static IGlobalConfiguration Configuration { get; } = new GlobalConfiguration();

        /// <summary>
        /// Connection string of the storage, as last given to UseSqlServerStorage.
        /// </summary>
        internal string ConnectionString { get; set; }
    }

    public static class SqlServerStorageExtensions
    {
        public static IGlobalConfiguration UseSqlServerStorage(this IGlobalConfiguration configuration, string nameOrConnectionString, SqlServerStorageOptions options)
        {
            if (configuration == null) throw new ArgumentNullException(nameof(configuration));
            if (string.IsNullOrEmpty(nameOrConnectionString)) throw new ArgumentNullException(nameof(nameOrConnectionString));
            if (options == null) throw new ArgumentNullException(nameof(options));

            ((GlobalConfiguration)configuration).ConnectionString = nameOrConnectionString;
            return configuration;
        }
    }
}

namespace Hangfire.SqlServer
{
    public class SqlServerStorageOptions
    {
        public TimeSpan QueuePollInterval { get; set; } = TimeSpan.FromSeconds(15);
    }
}
