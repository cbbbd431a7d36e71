// Plain stand-in for Hangfire.Core's OWIN start-up extensions (Hangfire.Core does not restore on
// net48 here). The server runs the recurring jobs while the application lives; the dashboard (a
// web page of the jobs) is not part of the stand-in.
using System;
using Owin;

namespace Hangfire
{
    public static class AppBuilderExtensions
    {
        public static IAppBuilder UseHangfireServer(this IAppBuilder builder)
        {
            if (builder == null) throw new ArgumentNullException(nameof(builder));
            builder.Properties["hangfire.BackgroundJobServer"] = new BackgroundJobServer();
            return builder;
        }

        public static IAppBuilder UseHangfireDashboard(this IAppBuilder builder)
        {
            if (builder == null) throw new ArgumentNullException(nameof(builder));
            return builder;
        }
    }
}
