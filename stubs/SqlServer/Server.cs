// Stand-in for SQL Server: the server's databases, one SQLite file each (<name>.db) in the data folder, plus master.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace SqlServerStandIn
{
    public sealed class Server
    {
        public readonly string DataDir;
        readonly object gate = new object();

        public Server(string dataDir)
        {
            DataDir = dataDir;
            Directory.CreateDirectory(dataDir);
            string master = Path.Combine(dataDir, "master.db");
            if (!File.Exists(master)) File.WriteAllBytes(master, new byte[0]);
        }

        /// <summary>The database names, as created (file names keep their case).</summary>
        public List<string> Databases()
        {
            lock (gate)
            {
                return Directory.GetFiles(DataDir, "*.db").Select(f => Path.GetFileNameWithoutExtension(f))
                                .OrderBy(n => n.Equals("master", StringComparison.OrdinalIgnoreCase) ? "" : n, StringComparer.OrdinalIgnoreCase).ToList();
            }
        }

        public string Find(string name)
        {
            // tempdb, model and msdb all open master's file here, whereas in SQL Server they are
            // separate databases.
            if (name.Equals("tempdb", StringComparison.OrdinalIgnoreCase) || name.Equals("model", StringComparison.OrdinalIgnoreCase) || name.Equals("msdb", StringComparison.OrdinalIgnoreCase))
                name = "master";
            return Databases().FirstOrDefault(n => n.Equals(name, StringComparison.OrdinalIgnoreCase));
        }

        public string PathOf(string name) { return Path.Combine(DataDir, name + ".db"); }

        public int DatabaseId(string name)
        {
            var all = Databases();
            int i = all.FindIndex(n => n.Equals(name, StringComparison.OrdinalIgnoreCase));
            if (i < 0) return 0;
            // Ids follow name order and shift whenever databases come or go. SQL Server fixes each
            // id at creation and gives 2 to 4 to tempdb, model and msdb.
            return i == 0 ? 1 : i + 4;
        }

        public void Create(string name)
        {
            if (name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || name.Contains("..") || name.Length == 0)
                throw new TsqlException(102, "Incorrect syntax near '" + name + "'.");
            lock (gate)
            {
                if (Find(name) != null || name.Equals("tempdb", StringComparison.OrdinalIgnoreCase))
                    throw new TsqlException(1801, "Database '" + name + "' already exists. Choose a different database name.");
                File.WriteAllBytes(PathOf(name), new byte[0]);
            }
        }

        public void Drop(string name)
        {
            lock (gate)
            {
                var n = Find(name);
                if (n == null || n.Equals("master", StringComparison.OrdinalIgnoreCase))
                    throw new TsqlException(3701, "Cannot drop the database '" + name + "', because it does not exist or you do not have permission.");
                foreach (var suffix in new[] { "", "-wal", "-shm" })
                    if (File.Exists(PathOf(n) + suffix)) File.Delete(PathOf(n) + suffix);
            }
        }
    }
}
