// Stand-in for SQL Server: the server's sessions as sys.sysprocesses lists them (each one's database, whether it runs
// a request, its open transactions).
using System.Collections.Generic;
using System.Linq;
using System.Text.Json;

namespace SqlServerStandIn
{
    public sealed partial class Session
    {
        static readonly List<Session> Live = new List<Session>();

        /// <summary>True while the session runs a request of its client.</summary>
        public volatile bool Running;

        /// <summary>The live sessions of the server, as the JSON rows sys.sysprocesses reads.</summary>
        public static string Processes(Server server)
        {
            lock (Live)
                return JsonSerializer.Serialize(Live.Where(x => x.Server == server).Select(x => new Dictionary<string, object>
                {
                    ["spid"] = x.spid,
                    ["dbid"] = server.DatabaseId(x.Database),
                    ["status"] = x.Running ? "runnable" : "sleeping",
                    ["open_tran"] = x.tranCount,
                }));
        }
    }
}
