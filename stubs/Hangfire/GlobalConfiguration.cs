// Plain stand-in for Hangfire.Core and Hangfire.SqlServer (Hangfire.Core does not restore on net48
// here): the global configuration and its SQL Server storage setting (see SqlServerStorage).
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
    }

    public static class SqlServerStorageExtensions
    {
        public static IGlobalConfiguration UseSqlServerStorage(this IGlobalConfiguration configuration, string nameOrConnectionString, SqlServerStorageOptions options)
        {
            if (configuration == null) throw new ArgumentNullException(nameof(configuration));
            if (string.IsNullOrEmpty(nameOrConnectionString)) throw new ArgumentNullException(nameof(nameOrConnectionString));
            if (options == null) throw new ArgumentNullException(nameof(options));

            SqlServerStorage.Usar(nameOrConnectionString);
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
