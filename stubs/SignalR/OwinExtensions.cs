// Plain stand-in for Microsoft.AspNet.SignalR.Core (no version restores here). MapSignalR maps
// the hubs of the web communication manager under /signalr; the stand-in records the path in the
// application's properties and serves no hub.
using System;

namespace Owin
{
    public static class OwinExtensions
    {
        public static IAppBuilder MapSignalR(this IAppBuilder builder)
        {
            if (builder == null) throw new ArgumentNullException(nameof(builder));
            builder.Properties["signalr.Path"] = "/signalr";
            return builder;
        }
    }
}
