// Stand-in for SQL Server: application locks (sp_getapplock, sp_releaseapplock) of a database's resources, held by a
// session or by its transaction and kept by the server for all its sessions; a lock that another session holds is
// waited for up to the call's timeout.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;

namespace SqlServerStandIn
{
    public sealed class AppLocks
    {
        sealed class Held { public int Spid; public bool Transaction; public string Mode; public int Count; }

        readonly Dictionary<string, List<Held>> held = new Dictionary<string, List<Held>>(StringComparer.Ordinal);

        static bool Conflicts(string a, string b)
        {
            return a == "exclusive" || b == "exclusive" || (a == "update" && b == "update");
        }

        /// <summary>0 when granted at once, 1 when granted after waiting for another session, -1 when the timeout (ms, -1
        /// waits for ever) ran out.</summary>
        public int Get(int spid, string key, string mode, bool transaction, int timeout)
        {
            var until = timeout < 0 ? DateTime.MaxValue : DateTime.UtcNow.AddMilliseconds(timeout);
            bool waited = false;
            lock (held)
            {
                while (true)
                {
                    if (!held.TryGetValue(key, out var list)) held[key] = list = new List<Held>();
                    if (!list.Any(h => h.Spid != spid && Conflicts(h.Mode, mode)))
                    {
                        var mine = list.FirstOrDefault(h => h.Spid == spid && h.Transaction == transaction && h.Mode == mode);
                        if (mine == null) list.Add(mine = new Held { Spid = spid, Transaction = transaction, Mode = mode });
                        mine.Count++;
                        return waited ? 1 : 0;
                    }
                    var left = until - DateTime.UtcNow;
                    if (left <= TimeSpan.Zero) return -1;
                    waited = true;
                    Monitor.Wait(held, left > TimeSpan.FromSeconds(1) ? TimeSpan.FromSeconds(1) : left);
                }
            }
        }

        /// <summary>0 when released, -999 when the session (or its transaction) does not hold the lock.</summary>
        public int Release(int spid, string key, bool transaction)
        {
            lock (held)
            {
                var mine = held.TryGetValue(key, out var list) ? list.FirstOrDefault(h => h.Spid == spid && h.Transaction == transaction) : null;
                if (mine == null) return -999;
                if (--mine.Count == 0) list.Remove(mine);
                if (list.Count == 0) held.Remove(key);
                Monitor.PulseAll(held);
                return 0;
            }
        }

        /// <summary>Releases the locks a session's transaction holds (at its commit or rollback), or all of the session's.</summary>
        public void ReleaseAll(int spid, bool transactionOnly)
        {
            lock (held)
            {
                foreach (var key in held.Keys.ToList())
                {
                    held[key].RemoveAll(h => h.Spid == spid && (h.Transaction || !transactionOnly));
                    if (held[key].Count == 0) held.Remove(key);
                }
                Monitor.PulseAll(held);
            }
        }
    }

    public sealed partial class Session
    {
        static readonly AppLocks Locks = new AppLocks();

        /// <summary>sp_getapplock @Resource, @LockMode, @LockOwner = 'Transaction', @LockTimeout = -1 (the session's
        /// LOCK_TIMEOUT); sp_releaseapplock @Resource, @LockOwner. Gives the procedure's return status.</summary>
        int AppLock(string proc, Func<int, string, object> arg)
        {
            string resource = Values.ToStringValue(arg(0, "@Resource"));
            if (resource == null) throw new TsqlException(201, "Procedure or function '" + proc + "' expects parameter '@Resource', which was not supplied.");
            bool get = proc == "sp_getapplock";
            string owner = (Values.ToStringValue(arg(get ? 2 : 1, "@LockOwner")) ?? "Transaction").Trim().ToLowerInvariant();
            if (owner != "transaction" && owner != "session")
                throw new TsqlException(50000, "Invalid value for @LockOwner: '" + owner + "'.");
            bool transaction = owner == "transaction";
            // a lock of the transaction outside one: the call's error status
            if (transaction && tranCount == 0) return -999;
            string key = Database.ToLowerInvariant() + "\0" + resource;
            if (!get)
            {
                int r = Locks.Release(spid, key, transaction);
                if (r != 0) throw new TsqlException(1223, "Cannot release the application lock (Database Principal: 'public', Resource: '" + resource + "') because it is not currently held.");
                return r;
            }
            string mode = (Values.ToStringValue(arg(1, "@LockMode")) ?? "").Trim().ToLowerInvariant();
            if (!new[] { "shared", "update", "intentshared", "intentexclusive", "exclusive" }.Contains(mode))
                throw new TsqlException(50000, "Invalid value for @LockMode: '" + mode + "'.");
            var t = arg(3, "@LockTimeout");
            return Locks.Get(spid, key, mode, transaction, t == null || t is DBNull ? -1 : (int)Values.ToInt64(t));
        }
    }
}
