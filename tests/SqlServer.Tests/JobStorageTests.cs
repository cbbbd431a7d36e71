// The T-SQL a job storage on SQL Server (Hangfire's) sends, through System.Data.SqlClient: application locks, MERGE,
// several RPCs in one request, SET XACT_ABORT ON, keys that ignore duplicates, TOP and OUTPUT of INSERT, UPDATE and
// DELETE, DELETE through a common table expression, and SQL built from rows with QUOTENAME.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using Xunit;

namespace SqlServer.Tests
{
    /// <summary>
    /// Each test opens its own connections to the Jobs database, which the constructor creates on
    /// the server's default database the first time any test of this class runs.
    /// </summary>
    public sealed class JobStorageTests : IClassFixture<SqlServerStub>
    {
        readonly SqlServerStub stub;

        public JobStorageTests(SqlServerStub stub)
        {
            this.stub = stub;
            using (var c = new SqlConnection(stub.ConnectionString()))
            {
                c.Open();
                Exec(c, "IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'Jobs') CREATE DATABASE Jobs");
            }
        }

        SqlConnection Open()
        {
            // Pooling=false gives every Open its own session, and closing it ends that session.
            // Session-owned application locks and SET options therefore cannot pass to a later
            // test through a pooled connection.
            var c = new SqlConnection(stub.ConnectionString("Jobs") + ";Pooling=false");
            c.Open();
            return c;
        }

        /// <summary>
        /// Returns the rows affected by the batch. The transaction parameter exists because
        /// SqlClient rejects a command on a connection with a pending local transaction unless that
        /// transaction is set on it.
        /// </summary>
        static int Exec(SqlConnection c, string sql, SqlTransaction t = null)
        {
            using (var cmd = new SqlCommand(sql, c, t)) return cmd.ExecuteNonQuery();
        }

        static object Scalar(SqlConnection c, string sql)
        {
            using (var cmd = new SqlCommand(sql, c)) return cmd.ExecuteScalar();
        }

        /// <summary>
        /// Each row becomes its values joined by '|'. DBNull prints as an empty string, and dates
        /// use the current culture, which the expected strings below build the same way.
        /// </summary>
        static List<string> Rows(SqlConnection c, string sql)
        {
            var rows = new List<string>();
            using (var cmd = new SqlCommand(sql, c))
            using (var r = cmd.ExecuteReader())
                while (r.Read())
                {
                    var v = new object[r.FieldCount];
                    r.GetValues(v);
                    rows.Add(string.Join("|", v));
                }
            return rows;
        }

        /// <summary>sp_getapplock called as a procedure, its status in the return value.</summary>
        static int AppLock(SqlConnection c, string procedure, string resource, int timeout = 0)
        {
            using (var cmd = new SqlCommand(procedure, c) { CommandType = CommandType.StoredProcedure })
            {
                cmd.Parameters.AddWithValue("@Resource", resource);
                // sp_releaseapplock takes no mode or timeout, so only sp_getapplock gets them.
                if (procedure == "sp_getapplock")
                {
                    cmd.Parameters.AddWithValue("@LockMode", "Exclusive");
                    cmd.Parameters.AddWithValue("@LockTimeout", timeout);
                }
                // Owner 'Session' ties the lock to the connection rather than to a transaction, so
                // it can be taken and released with no transaction open.
                cmd.Parameters.AddWithValue("@LockOwner", "Session");
                // The procedure's status comes back in the return-value parameter, e.g. 0 when
                // granted or released and -1 when the timeout ran out.
                var status = cmd.Parameters.Add("@Result", SqlDbType.Int);
                status.Direction = ParameterDirection.ReturnValue;
                cmd.ExecuteNonQuery();
                return (int)status.Value;
            }
        }

        [Fact]
        public void AnApplicationLockIsHeldUntilItsTransactionOrSessionLetsItGo()
        {
            using (var a = Open())
            using (var b = Open())
            {
                var t = a.BeginTransaction();
                // Without @LockOwner the lock belongs to transaction t, so this command must carry
                // t.
                using (var cmd = new SqlCommand("DECLARE @r int; EXEC @r = sp_getapplock @Resource = 'Jobs:SchemaLock', @LockMode = 'Exclusive'; SELECT @r", a, t))
                    Assert.Equal(0, cmd.ExecuteScalar());
                // A timeout of 0 fails at once with -1 while connection a's transaction holds the
                // lock.
                Assert.Equal(-1, AppLock(b, "sp_getapplock", "Jobs:SchemaLock"));
                // Committing ends the transaction that owns a's lock, which frees it for b.
                t.Commit();

                Assert.Equal(0, AppLock(b, "sp_getapplock", "Jobs:SchemaLock"));
                // Now b holds it as a session lock, so a waits 200 ms and gets -1.
                Assert.Equal(-1, AppLock(a, "sp_getapplock", "Jobs:SchemaLock", 200));
                Assert.Equal(0, AppLock(b, "sp_releaseapplock", "Jobs:SchemaLock"));
                // b released its only hold on the line above. Releasing again raises error 1223,
                // which SqlClient throws instead of returning a status.
                Assert.Equal(1223, Assert.Throws<SqlException>(() => AppLock(b, "sp_releaseapplock", "Jobs:SchemaLock")).Number);
                Assert.Equal(0, AppLock(a, "sp_getapplock", "Jobs:SchemaLock"));
            }
        }

        [Fact]
        public void MergeUpdatesTheMatchedRowsAndInsertsTheOthers()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE Servidor (Id nvarchar(200) NOT NULL, Dados nvarchar(max) NULL, Batimento datetime NOT NULL, CONSTRAINT PK_Servidor PRIMARY KEY (Id))");
                const string batimento = "MERGE Servidor WITH (HOLDLOCK) AS Target USING (VALUES (@id, @dados, SYSUTCDATETIME())) AS Source (Id, Dados, Batimento) " +
                                         "ON Target.Id = Source.Id WHEN MATCHED THEN UPDATE SET Dados = Source.Dados, Batimento = Source.Batimento " +
                                         "WHEN NOT MATCHED THEN INSERT (Id, Dados, Batimento) VALUES (Source.Id, Source.Dados, Source.Batimento);";
                // 'WEB:1' matches 'web:1' under a case-insensitive collation, which this test
                // expects of the database. The second call therefore updates the first row,
                // keeping the first spelling of Id, and the third inserts a new row. Each MERGE
                // touches one row.
                foreach (var (id, dados) in new[] { ("web:1", "a"), ("WEB:1", "b"), ("web:2", "c") })
                    using (var cmd = new SqlCommand(batimento, c))
                    {
                        cmd.Parameters.AddWithValue("@id", id);
                        cmd.Parameters.AddWithValue("@dados", dados);
                        Assert.Equal(1, cmd.ExecuteNonQuery());
                    }
                Assert.Equal(new[] { "web:1|b", "web:2|c" }, Rows(c, "SELECT Id, Dados FROM Servidor ORDER BY Id"));

                // counters taken out into a table variable and added up into their aggregate, the later expiry kept
                Exec(c, "CREATE TABLE Agregado ([Key] nvarchar(100) NOT NULL PRIMARY KEY, [Value] bigint NOT NULL, ExpireAt datetime NULL)");
                Exec(c, "CREATE TABLE Contador ([Key] nvarchar(100) NOT NULL, [Value] int NOT NULL, ExpireAt datetime NULL)");
                Exec(c, "INSERT INTO Agregado VALUES ('ok', 10, '2030-01-01')");
                Exec(c, "INSERT INTO Contador VALUES ('ok', 1, '2031-01-01'), ('ok', 2, NULL), ('falha', 5, NULL)");
                // Trace: the DELETE moves all 3 counter rows into @Contados, which groups into ok
                // = 1+2 = 3 with expiry 2031 and falha = 5 with NULL. The MERGE updates ok to 10+3
                // = 13 and inserts falha, so 3 + 2 = 5 rows are reported. @Contados is declared
                // COLLATE DATABASE_DEFAULT so the key comparison does not mix collations.
                Assert.Equal(5, Exec(c, "DECLARE @Contados TABLE ([Key] nvarchar(100) COLLATE DATABASE_DEFAULT NOT NULL, [Value] int NOT NULL, ExpireAt datetime NULL); " +
                                        "SET XACT_ABORT ON; BEGIN TRAN; " +
                                        "DELETE TOP (1000) C OUTPUT DELETED.[Key], DELETED.[Value], DELETED.ExpireAt INTO @Contados FROM Contador C WITH (READPAST, XLOCK, INDEX(0)); " +
                                        "MERGE Agregado WITH (FORCESEEK, HOLDLOCK) AS [Target] USING (SELECT [Key], SUM([Value]) AS [Value], MAX(ExpireAt) AS ExpireAt FROM @Contados GROUP BY [Key]) " +
                                        "AS [Source] ([Key], [Value], ExpireAt) ON [Target].[Key] COLLATE DATABASE_DEFAULT = [Source].[Key] COLLATE DATABASE_DEFAULT " +
                                        "WHEN MATCHED THEN UPDATE SET [Target].[Value] = [Target].[Value] + [Source].[Value], " +
                                        "[Target].ExpireAt = (SELECT MAX(ExpireAt) FROM (VALUES ([Source].ExpireAt), ([Target].ExpireAt)) AS MaxExpireAt(ExpireAt)) " +
                                        "WHEN NOT MATCHED THEN INSERT ([Key], [Value], ExpireAt) VALUES ([Source].[Key], [Source].[Value], [Source].ExpireAt); " +
                                        "COMMIT TRAN"));
                // MAX over the VALUES pair ignores the NULL and picks the later of 2030 and 2031.
                // falha's NULL expiry prints as nothing after its last '|'.
                Assert.Equal(new[] { "falha|5|", "ok|13|" + new DateTime(2031, 1, 1) }, Rows(c, "SELECT [Key], [Value], ExpireAt FROM Agregado ORDER BY [Key]"));
                Assert.Equal(0, Scalar(c, "SELECT count(*) FROM Contador"));
            }
        }

        [Fact]
        public void EveryRpcOfARequestRuns()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE Lote (Cod int NOT NULL, Nome nvarchar(20) NULL)");
                // the client's batch of commands (as a job storage sends a transaction's commands): one request, one RPC each
                var tipo = typeof(SqlCommand).Assembly.GetType("System.Data.SqlClient.SqlCommandSet");
                // SqlCommandSet is internal, so it is built and driven through reflection, with
                // true allowing its non-public constructor.
                var lote = Activator.CreateInstance(tipo, true);
                tipo.GetProperty("Connection", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).SetValue(lote, c);
                for (int i = 1; i <= 3; i++)
                {
                    // The appended commands have no connection of their own; the set runs them all
                    // on c, each as a separate RPC with its own @cod and @nome.
                    var cmd = new SqlCommand("INSERT INTO Lote (Cod, Nome) VALUES (@cod, @nome)");
                    cmd.Parameters.AddWithValue("@cod", i);
                    cmd.Parameters.AddWithValue("@nome", "n" + i);
                    tipo.GetMethod("Append", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(lote, new object[] { cmd });
                }
                // The set's ExecuteNonQuery returns the rows affected by all three RPCs together,
                // 1 + 1 + 1.
                Assert.Equal(3, tipo.GetMethod("ExecuteNonQuery", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(lote, null));
                Assert.Equal(new[] { "1|n1", "2|n2", "3|n3" }, Rows(c, "SELECT Cod, Nome FROM Lote ORDER BY Cod"));
            }
        }

        [Fact]
        public void UnderXactAbortAFailedStatementRollsBackAndEndsTheBatch()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE Estado (Id int NOT NULL PRIMARY KEY)");
                // The second insert of key 1 violates the primary key (2627). Under XACT_ABORT ON
                // that error rolls back the whole transaction and stops the batch, so the insert
                // of 2 and the COMMIT never run.
                var e = Assert.Throws<SqlException>(() => Exec(c, "SET XACT_ABORT ON; BEGIN TRAN; INSERT INTO Estado VALUES (1); INSERT INTO Estado VALUES (1); INSERT INTO Estado VALUES (2); COMMIT"));
                Assert.Equal(2627, e.Number);
                // No transaction is left open, and the row of the first insert is gone too.
                Assert.Equal(0, Scalar(c, "SELECT @@TRANCOUNT"));
                Assert.Equal(0, Scalar(c, "SELECT count(*) FROM Estado"));
                // without it, the failed statement alone is undone
                Assert.Throws<SqlException>(() => Exec(c, "SET XACT_ABORT OFF; BEGIN TRAN; INSERT INTO Estado VALUES (1); INSERT INTO Estado VALUES (1); INSERT INTO Estado VALUES (2); COMMIT"));
                // Trace: 1 is inserted, the duplicate fails alone, 2 is inserted and COMMIT runs,
                // leaving 2 rows, though the error still surfaces as an exception.
                Assert.Equal(2, Scalar(c, "SELECT count(*) FROM Estado"));
            }
        }

        [Fact]
        public void AKeyThatIgnoresDuplicatesSkipsATakenKeyWithAWarning()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE Hash ([Key] nvarchar(100) NOT NULL, Field nvarchar(100) NOT NULL, Value nvarchar(max) NULL, CONSTRAINT PK_Hash PRIMARY KEY ([Key], Field))");
                // IGNORE_DUP_KEY makes an INSERT skip a taken key with warning 3604 instead of
                // failing.
                Exec(c, "ALTER TABLE Hash REBUILD WITH (IGNORE_DUP_KEY = ON)");
                Exec(c, "CREATE TABLE Conjunto ([Key] nvarchar(100) NOT NULL, Value nvarchar(256) NOT NULL)");
                Exec(c, "CREATE UNIQUE INDEX UX_Conjunto ON Conjunto ([Key], Value) WITH (IGNORE_DUP_KEY = ON)");
                var avisos = new List<int>();
                // The warning is low-severity, so it arrives as an InfoMessage and not as a
                // SqlException.
                c.InfoMessage += (s, e) => { foreach (SqlError a in e.Errors) avisos.Add(a.Number); };
                // The first call inserts 1 row and skips the update. The second call's insert is
                // ignored, so @@ROWCOUNT is 0 and the update changes the value to '2'. Both calls
                // report 1 row in total.
                const string gravar = "INSERT INTO Hash ([Key], Field, Value) VALUES (@key, @field, @value); " +
                                      "IF @@ROWCOUNT = 0 UPDATE Hash SET Value = @value WHERE [Key] = @key AND Field = @field";
                foreach (var valor in new[] { "1", "2" })
                    using (var cmd = new SqlCommand(gravar, c))
                    {
                        cmd.Parameters.AddWithValue("@key", "recurring-job:a");
                        cmd.Parameters.AddWithValue("@field", "Cron");
                        cmd.Parameters.AddWithValue("@value", valor);
                        Assert.Equal(1, cmd.ExecuteNonQuery());
                    }
                Assert.Equal(new[] { "recurring-job:a|Cron|2" }, Rows(c, "SELECT * FROM Hash"));
                // Only the second write hit a taken key, so exactly one 3604 is collected before
                // the Conjunto insert.
                Assert.Equal(new[] { 3604 }, avisos);
                // ('K', 'A') duplicates ('k', 'a') under the case-insensitive collation the test
                // expects, so it is skipped and 2 of the 3 rows go in.
                Assert.Equal(2, Exec(c, "INSERT INTO Conjunto SELECT 'k', 'a' UNION ALL SELECT 'k', 'b' UNION ALL SELECT 'K', 'A'"));
                // an update that would take a key still fails
                Assert.Equal(2601, Assert.Throws<SqlException>(() => Exec(c, "UPDATE Conjunto SET Value = 'a' WHERE Value = 'b'")).Number);
            }
        }

        [Fact]
        public void TopAndOutputOfUpdateDeleteAndInsertGiveTheRowsChanged()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE Fila (Id bigint IDENTITY(1,1) NOT NULL, JobId bigint NOT NULL, Queue nvarchar(50) NOT NULL, FetchedAt datetime NULL, CONSTRAINT PK_Fila PRIMARY KEY (Queue, Id))");
                using (var cmd = new SqlCommand("INSERT INTO Fila (JobId, Queue) OUTPUT INSERTED.Id VALUES (10, 'default'), (11, 'default'), (12, 'critical')", c))
                using (var r = cmd.ExecuteReader())
                {
                    var ids = new List<long>();
                    while (r.Read()) ids.Add(r.GetInt64(0));
                    // The multi-row insert hands back the three identity values 1, 2 and 3 through
                    // OUTPUT INSERTED.Id.
                    Assert.Equal(new long[] { 1, 2, 3 }, ids);
                }
                // a worker takes the first job of its queues
                const string buscar = "UPDATE TOP (1) JQ SET FetchedAt = GETUTCDATE() OUTPUT INSERTED.Id, INSERTED.JobId, INSERTED.Queue, INSERTED.FetchedAt " +
                                      "FROM Fila JQ WITH (FORCESEEK, READPAST, UPDLOCK, ROWLOCK) WHERE Queue IN ('default') AND (FetchedAt IS NULL OR FetchedAt < DATEADD(second, -1800, GETUTCDATE()))";
                using (var cmd = new SqlCommand(buscar, c))
                using (var r = cmd.ExecuteReader())
                {
                    Assert.True(r.Read());
                    Assert.Equal(10L, r.GetInt64(1));
                    // FetchedAt comes from GETUTCDATE, so it must lie within a minute of the
                    // client's UTC clock.
                    Assert.True(Math.Abs((r.GetDateTime(3) - DateTime.UtcNow).TotalMinutes) < 1);
                    Assert.False(r.Read());
                }
                // Job 10 was fetched just now, not more than 1800 seconds (30 minutes) ago, so it
                // is skipped and the next call takes job 11.
                Assert.Equal(new[] { "11" }, Rows(c, buscar).ConvertAll(l => l.Split('|')[1]));
                // Both 'default' jobs are now fetched and 'critical' is not among the queues asked
                // for, so nothing is left.
                Assert.Empty(Rows(c, buscar));

                Exec(c, "CREATE TABLE Tirados (JobId bigint, Queue nvarchar(50))");
                using (var cmd = new SqlCommand("DELETE TOP (@count) T OUTPUT DELETED.JobId, DELETED.Queue INTO Tirados FROM Fila T WITH (FORCESEEK) WHERE FetchedAt IS NOT NULL", c))
                {
                    cmd.Parameters.AddWithValue("@count", 1);
                    // Two rows have FetchedAt set (jobs 10 and 11). TOP (@count) with 1 deletes
                    // only one of them, and OUTPUT INTO copies it to Tirados.
                    Assert.Equal(1, cmd.ExecuteNonQuery());
                }
                Assert.Equal(new[] { "10|default" }, Rows(c, "SELECT * FROM Tirados"));
                Assert.Equal(new[] { "2|11", "3|12" }, Rows(c, "SELECT Id, JobId FROM Fila ORDER BY Id"));
            }
        }

        [Fact]
        public void DeleteThroughACommonTableExpressionDeletesItsTablesRows()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE Lista (Id bigint IDENTITY(1,1) NOT NULL, [Key] nvarchar(100) NOT NULL, Value nvarchar(max) NULL)");
                Exec(c, "INSERT INTO Lista ([Key], Value) VALUES ('l', '1'), ('l', '2'), ('l', '3'), ('l', '4'), ('m', '5')");
                // the list kept to its two latest items
                Assert.Equal(2, Exec(c, ";WITH cte AS (SELECT row_number() OVER (ORDER BY Id DESC) AS row_num FROM Lista WITH (XLOCK, FORCESEEK) WHERE [Key] = 'l') " +
                                        "DELETE FROM cte WHERE row_num NOT BETWEEN 1 AND 2"));
                // Of the two 'l' rows left (Ids 3 and 4), one is deleted; the next assertion
                // expects Id 3 to be the one.
                Assert.Equal(1, Exec(c, ";WITH cte AS (SELECT Id FROM Lista WHERE [Key] = 'l') DELETE TOP (1) FROM cte"));
                Assert.Equal(new[] { "4", "5" }, Rows(c, "SELECT Value FROM Lista ORDER BY Id"));
            }
        }

        [Fact]
        public void SqlBuiltFromRowsWithQuotenameRuns()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE [Set] (Id int NOT NULL, [Key] nvarchar(100) NULL, Score float NULL)");
                Exec(c, "CREATE INDEX [IX_Set_Key] ON [Set] ([Key])");
                // Inside brackets, ']]' stands for one ']', so this index is named IX_Set]Score.
                Exec(c, "CREATE INDEX [IX_Set]]Score] ON [Set] (Score)");
                // every secondary index of the table dropped by the statements its rows make
                Exec(c, "DECLARE @sql nvarchar(max) = N''; " +
                        "SELECT @sql += N'DROP INDEX ' + QUOTENAME(i.name) + ' ON ' + QUOTENAME(o.name) + ';' FROM sys.indexes AS i INNER JOIN sys.tables AS o ON i.[object_id] = o.[object_id] " +
                        "WHERE o.name = 'Set' AND i.is_primary_key = 0 AND i.index_id <> 0; " +
                        "EXEC sp_executesql @sql");
                Assert.Equal(0, Scalar(c, "SELECT count(*) FROM sys.indexes i INNER JOIN sys.tables o ON i.[object_id] = o.[object_id] WHERE o.name = 'Set'"));
                // With '"' as the delimiter, QUOTENAME doubles the embedded quote: x"y becomes
                // "x""y".
                Assert.Equal("\"x\"\"y\"", Scalar(c, "SELECT QUOTENAME('x\"y', '\"')"));
                // SYSUTCDATETIME must report UTC, so it falls within a minute of the client's
                // clock.
                Assert.True(Math.Abs(((DateTime)Scalar(c, "SELECT SYSUTCDATETIME()") - DateTime.UtcNow).TotalMinutes) < 1);
            }
        }
    }
}
