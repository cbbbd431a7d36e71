// Plain stand-in for the Owin package (not served here): the application builder an OWIN startup
// class is handed. The web host creates one and passes it to the startup's Configuration.
using System.Collections.Generic;

namespace Owin
{
    public interface IAppBuilder
    {
        /// <summary>
        /// Settings and services the startup extensions share with the host.
        /// </summary>
        IDictionary<string, object> Properties { get; }
    }
}
