// Stand-in for SQL Server: one session (connection state: database, variables, DATEFORMAT, transaction,
// identity) and the execution of each T-SQL statement, parsed by ScriptDom, on SQLite.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.Json;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    public sealed partial class Session : IDisposable
    {
        public readonly Server Server;
        readonly int spid;
        public string Database = "master";
        string loginDatabase = "master";
        public string DateFormat = "mdy";
        bool noCount;
        object identity = DBNull.Value;
        long rowCount;
        int tranCount;
        SqliteConnection tranConn;   // the SQLite transaction of the open T-SQL one, begun at its first write
        byte[] tranDescriptor = new byte[8];
        long tranSeq;
        int lastError;
        int returnStatus;
        bool xactAbort;
        string errorMessage;
        int errorNumber;
        string lastSql;
        readonly Dictionary<string, SqliteConnection> conns = new Dictionary<string, SqliteConnection>(StringComparer.OrdinalIgnoreCase);
        Dictionary<string, Variable> variables = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
        readonly List<(string db, string table)> tempTables = new List<(string, string)>();
        readonly HashSet<string> identityInsert = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        readonly Dictionary<string, TableDef> defCache = new Dictionary<string, TableDef>(StringComparer.OrdinalIgnoreCase);

        public sealed class Variable { public SqlType Type; public object Value = DBNull.Value; }

        enum Flow { Normal, Break, Continue, Return }

        public Session(Server server, int spid) { Server = server; this.spid = spid; lock (Live) Live.Add(this); }

        // ---------- connections ----------

        public void Login(string database)
        {
            string db = Server.Find(database);
            if (db == null) throw new TsqlException(4060, "Cannot open database \"" + database + "\" requested by the login. The login failed.", 11);
            Database = loginDatabase = db;
            Conn();
        }

        public SqliteConnection Conn() { return Conn(Database); }

        SqliteConnection Conn(string db)
        {
            if (conns.TryGetValue(db, out var c)) return c;
            c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = Server.PathOf(db), Pooling = false }.ToString());
            c.Open();
            // Lock waits end after 30 seconds with error 1222 through MapError, while
            // @@LOCK_TIMEOUT still reports -1. SQL Server's default of -1 waits without limit.
            Catalog.Exec(c, "PRAGMA busy_timeout = 30000");
            try { Catalog.Exec(c, "PRAGMA journal_mode = WAL"); } catch (SqliteException) { }
            Catalog.Exec(c, "PRAGMA legacy_alter_table = ON");
            Catalog.Exec(c, "PRAGMA case_sensitive_like = OFF");
            Functions.Register(c, this);
            Catalog.Ensure(c);
            Catalog.CreateSystemViews(c, db);
            conns[db] = c;
            return c;
        }

        /// <summary>The reset-connection flag of a pooled connection's next request: back to the login state.</summary>
        public void Reset(bool keepTransaction = false)
        {
            if (!keepTransaction)
            {
                if (tranConn != null) { try { Catalog.Exec(tranConn, "ROLLBACK"); } catch (SqliteException) { } }
                tranCount = 0; tranConn = null;
                Locks.ReleaseAll(spid, false);
            }
            // #temp tables live in the database's file here: drop this session's ones
            foreach (var (db, table) in tempTables)
            {
                // These #temp tables sit in the shared database file, so other sessions on the
                // same database see them and collide on their names. SQL Server gives each session
                // its own copy in tempdb.
                try { if (conns.TryGetValue(db, out var c) && Catalog.Get(c, table) != null) Catalog.Drop(c, table); }
                catch (SqliteException) { }
            }
            tempTables.Clear();
            defCache.Clear();
            DateFormat = "mdy";
            noCount = false;
            xactAbort = false;
            identityInsert.Clear();
            Database = loginDatabase;
            identity = DBNull.Value;
        }

        public void Dispose()
        {
            lock (Live) Live.Remove(this);
            Reset();
            foreach (var c in conns.Values) c.Dispose();
            conns.Clear();
        }

        public TableDef TableDef(string name)
        {
            if (name == null) return null;
            name = name.TrimEnd(' ');
            if (defCache.TryGetValue(name, out var d)) return d;
            d = Catalog.Get(Conn(), name);
            defCache[name] = d;
            return d;
        }

        public TableDef ViewDef(string name) { return name == null ? null : Catalog.Get(Conn(), name.TrimEnd(' '), "__tsql_views"); }

        public bool TryGetVariableType(string name, out SqlType t)
        {
            t = null;
            if (variables.TryGetValue(name, out var v)) { t = v.Type; return true; }
            return false;
        }

        public void RefreshDatabases()
        {
            var c = Conn();
            Catalog.Exec(c, "DELETE FROM temp.sys_databases");
            foreach (var n in Server.Databases())
            {
                using (var cmd = c.CreateCommand())
                {
                    cmd.CommandText = "INSERT INTO temp.sys_databases VALUES ($n, $id, '2000-01-01 00:00:00.000', 150, 'Latin1_General_CI_AS', 0, 'ONLINE', 3, 'SIMPLE', 0, 0, 'MULTI_USER')";
                    cmd.Parameters.AddWithValue("$n", n);
                    cmd.Parameters.AddWithValue("$id", Server.DatabaseId(n));
                    cmd.ExecuteNonQuery();
                }
            }
        }

        // ---------- requests ----------

        public void ExecuteRpc(string proc, List<RpcParam> pars, IOutput output)
        {
            Log.Write(spid, "rpc " + proc + " " + (pars.Count > 0 && pars[0].Value is string st ? Short(st) : ""));
            if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                if (pars.Count == 0) throw new TsqlException(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.");
                string stmt = Values.ToStringValue(pars[0].Value) ?? "";
                var preset = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
                var declared = pars.Count > 1 ? ParseParamDecls(Values.ToStringValue(pars[1].Value)) : new List<(string, SqlType)>();
                for (int i = 2; i < pars.Count; i++)
                {
                    var p = pars[i];
                    string name = string.IsNullOrEmpty(p.Name) ? (i - 2 < declared.Count ? declared[i - 2].Item1 : "@p" + (i - 2)) : p.Name;
                    if (!name.StartsWith("@")) name = "@" + name;
                    var decl = declared.FirstOrDefault(x => x.Item1.Equals(name, StringComparison.OrdinalIgnoreCase)).Item2;
                    preset[name] = new Variable { Type = decl ?? p.Type, Value = Values.ToStorage(p.Value) };
                }
                foreach (var d in declared)
                    if (!preset.ContainsKey(d.Item1)) preset[d.Item1] = new Variable { Type = d.Item2 };
                // a SET DATEFORMAT of the statement lasts as long as it, as in SQL Server's dynamic SQL
                string dateFormat = DateFormat;
                try { ExecuteBatch(stmt, preset, output); }
                finally { DateFormat = dateFormat; }
                return;
            }
            var args = pars.Select(p => (p.Name, Values.ToStorage(p.Value))).ToList();
            variables = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
            try
            {
                returnStatus = 0;
                RunProcedure(proc, args, output);
                if (output is TokenWriter tw) tw.ReturnStatus = returnStatus;
            }
            catch (TsqlException e) { output.Error(e); }
            catch (SqliteException e) { output.Error(MapError(e)); }
            output.Done(0, false);
        }

        static List<(string, SqlType)> ParseParamDecls(string decl)
        {
            var list = new List<(string, SqlType)>();
            if (string.IsNullOrWhiteSpace(decl)) return list;
            int depth = 0, start = 0;
            var parts = new List<string>();
            for (int i = 0; i < decl.Length; i++)
            {
                if (decl[i] == '(') depth++;
                else if (decl[i] == ')') depth--;
                else if (decl[i] == ',' && depth == 0) { parts.Add(decl.Substring(start, i - start)); start = i + 1; }
            }
            parts.Add(decl.Substring(start));
            foreach (var p in parts)
            {
                var t = p.Trim();
                int sp = t.IndexOfAny(new[] { ' ', '\t' });
                if (sp < 0) continue;
                string name = t.Substring(0, sp);
                string type = t.Substring(sp).Trim();
                if (type.EndsWith(" output", StringComparison.OrdinalIgnoreCase)) type = type.Substring(0, type.Length - 7).Trim();
                if (type.EndsWith(" out", StringComparison.OrdinalIgnoreCase)) type = type.Substring(0, type.Length - 4).Trim();
                list.Add((name, SqlType.Parse(type)));
            }
            return list;
        }

        static string Short(string s) { s = s.Replace("\r", " ").Replace("\n", " "); return s.Length > 300 ? s.Substring(0, 300) + "..." : s; }

        public void ExecuteBatch(string text, Dictionary<string, Variable> preset, IOutput output)
        {
            if (preset == null) Log.Write(spid, "batch " + Short(text));
            variables = preset ?? new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
            var parser = new TSql160Parser(true);
            var script = parser.Parse(new StringReader(text), out IList<ParseError> errors) as TSqlScript;
            if (errors.Count > 0)
            {
                var e = errors[0];
                Log.Write(spid, "parse error: " + e.Message);
                output.Error(new TsqlException(102, e.Message.StartsWith("Incorrect syntax") ? e.Message : "Incorrect syntax near line " + e.Line + ": " + e.Message, 15, true));
                output.Done(0, false);
                return;
            }
            // Each GO-separated batch of the text runs in turn. SQL Server itself rejects GO as
            // syntax, because only client tools treat it as a separator.
            foreach (var batch in script.Batches)
            {
                try
                {
                    RunList(batch.Statements, output, false);
                }
                catch (BatchAbort) { }
            }
            DropTableVariables(variables, null);
        }

        sealed class BatchAbort : Exception { }

        Flow RunList(IList<TSqlStatement> statements, IOutput output, bool inTry)
        {
            foreach (var st in statements)
            {
                var f = Run(st, output, inTry);
                if (f != Flow.Normal) return f;
            }
            return Flow.Normal;
        }

        Flow Run(TSqlStatement st, IOutput output, bool inTry)
        {
            defCache.Clear();
            try
            {
                var f = ExecuteBound(st, output, inTry);
                lastError = 0;
                return f;
            }
            catch (TsqlException e) when (!inTry)
            {
                Fail(e, st, output);
            }
            catch (SqliteException e) when (!inTry)
            {
                Log.Write(spid, "sqlite: " + Short(lastSql ?? ""));
                Fail(MapError(e), st, output);
            }
            catch (BatchAbort) { throw; }
            catch (Exception e) when (!inTry && !(e is TsqlException) && !(e is SqliteException))
            {
                Log.Write(spid, "internal error: " + e);
                Fail(new TsqlException(50000, "SQL Server stand-in: " + e.Message), st, output);
            }
            return Flow.Normal;
        }

        void Fail(TsqlException e, TSqlStatement st, IOutput output)
        {
            Log.Write(spid, "error " + e.Number + ": " + e.Message);
            lastError = e.Number;
            output.Error(e);
            output.Done(0, false);
            // SET XACT_ABORT ON: a failed statement rolls back the transaction and ends the batch
            if (xactAbort && tranCount > 0) RollbackTransaction(output);
            if (e.AbortsBatch || xactAbort) throw new BatchAbort();
        }

        public TsqlException MapError(SqliteException e)
        {
            string m = e.Message;
            string msg = m.Contains("': ") ? m.Substring(m.IndexOf("': ", StringComparison.Ordinal) + 3) : m;
            if (msg.EndsWith("'.")) msg = msg.Substring(0, msg.Length - 2);
            int tag = msg.IndexOf(Functions.ErrorTag, StringComparison.Ordinal);
            if (tag >= 0)
            {
                var f = msg.Substring(tag + Functions.ErrorTag.Length).Split(new[] { '#' }, 3);
                return new TsqlException(int.Parse(f[0]), f[2], byte.Parse(f[1]));
            }
            string after(string key) { int k = msg.IndexOf(key, StringComparison.Ordinal); return k < 0 ? "" : msg.Substring(k + key.Length).Trim().TrimEnd('.'); }
            if (msg.Contains("no such table:"))
            {
                string t = after("no such table:");
                if (t.StartsWith("main.")) t = t.Substring(5);
                return new TsqlException(208, "Invalid object name '" + t + "'.", 16, true);
            }
            if (msg.Contains("no such column:")) { string c = after("no such column:"); return new TsqlException(207, "Invalid column name '" + c.Split('.').Last() + "'.", 16, true); }
            if (msg.Contains("no such function:")) return new TsqlException(195, "'" + after("no such function:") + "' is not a recognized built-in function name.", 15, true);
            if (msg.Contains("already exists")) return new TsqlException(2714, "There is already an object named '" + msg.Split(' ').Skip(1).FirstOrDefault() + "' in the database.");
            if (msg.Contains("UNIQUE constraint failed:"))
            {
                var cols = after("UNIQUE constraint failed:").Split(',').Select(x => x.Trim()).ToList();
                string table = cols[0].Contains('.') ? cols[0].Substring(0, cols[0].LastIndexOf('.')) : "";
                var colNames = cols.Select(x => x.Contains('.') ? x.Substring(x.LastIndexOf('.') + 1) : x).ToList();
                var def = table.Length > 0 ? TableDef(table) : null;
                var k = def?.Constraints.FirstOrDefault(x => (x.Kind == "PK" || x.Kind == "UQ") && x.Columns.Count == colNames.Count && x.Columns.All(cn => colNames.Contains(cn, StringComparer.OrdinalIgnoreCase)));
                if (k != null)
                    return new TsqlException(2627, "Violation of " + (k.Kind == "PK" ? "PRIMARY KEY" : "UNIQUE KEY") + " constraint '" + k.Name + "'. Cannot insert duplicate key in object '" + Schemas.Display(def.Name) + "'.", 14);
                var ix = def?.Indexes.FirstOrDefault(x => x.Unique && x.Columns.Count == colNames.Count && x.Columns.All(cn => colNames.Contains(cn, StringComparer.OrdinalIgnoreCase)));
                return new TsqlException(2601, "Cannot insert duplicate key row in object '" + Schemas.Display(table) + "' with unique index '" + (ix?.Name ?? "?") + "'.", 14);
            }
            if (msg.Contains("NOT NULL constraint failed:"))
            {
                string tc = after("NOT NULL constraint failed:");
                string t = tc.Contains('.') ? tc.Substring(0, tc.LastIndexOf('.')) : tc, c = tc.Contains('.') ? tc.Substring(tc.LastIndexOf('.') + 1) : tc;
                return new TsqlException(515, "Cannot insert the value NULL into column '" + c + "', table '" + Database + "." + Schemas.Display(t) + "'; column does not allow nulls. INSERT fails.");
            }
            if (msg.Contains("CHECK constraint failed:"))
                return new TsqlException(547, "The statement conflicted with the CHECK constraint \"" + after("CHECK constraint failed:") + "\". The conflict occurred in database \"" + Database + "\".");
            if (msg.Contains("FOREIGN KEY constraint failed"))
                return new TsqlException(547, "The statement conflicted with a FOREIGN KEY constraint in database \"" + Database + "\".");
            if (msg.Contains("duplicate column name:"))
                return new TsqlException(2705, "Column names in each table must be unique. Column name '" + after("duplicate column name:") + "' is specified more than once.");
            if (msg.Contains("syntax error") || msg.Contains("incomplete input"))
                return new TsqlException(102, "Incorrect syntax (SQL Server stand-in could not translate): " + msg, 15, true);
            if (msg.Contains("database is locked") || msg.Contains("database table is locked"))
                return new TsqlException(1222, "Lock request time out period exceeded.");
            if (e.InnerException is TsqlException te) return te;
            return new TsqlException(50000, "SQL Server stand-in: " + msg);
        }

        // ---------- statements ----------

        Flow Execute(TSqlStatement st, IOutput output, bool inTry)
        {
            if (tranCount > 0 && tranConn == null && Writes(st)) BeginWrite();
            switch (st)
            {
                case SelectStatement sel: Select(sel, output); return Flow.Normal;
                case InsertStatement ins: Insert(ins, output); return Flow.Normal;
                case UpdateStatement upd: Update(upd, output); return Flow.Normal;
                case DeleteStatement del: Delete(del, output); return Flow.Normal;
                case MergeStatement mg: Merge(mg, output); return Flow.Normal;
                case BeginEndBlockStatement be: return RunList(be.StatementList.Statements, output, inTry);
                case IfStatement ifs:
                    if (Predicate(ifs.Predicate)) return ifs.ThenStatement == null ? Flow.Normal : RunNested(ifs.ThenStatement, output, inTry);
                    return ifs.ElseStatement == null ? Flow.Normal : RunNested(ifs.ElseStatement, output, inTry);
                case WhileStatement ws:
                    while (Predicate(ws.Predicate))
                    {
                        var f = RunNested(ws.Statement, output, inTry);
                        if (f == Flow.Break) break;
                        if (f == Flow.Return) return f;
                    }
                    return Flow.Normal;
                case BreakStatement _: return Flow.Break;
                case ContinueStatement _: return Flow.Continue;
                case ReturnStatement _: return Flow.Return;
                case TryCatchStatement tc:
                    try
                    {
                        return RunList(tc.TryStatements.Statements, output, true);
                    }
                    catch (Exception e) when (e is TsqlException || e is SqliteException)
                    {
                        // Every error raised inside TRY lands in CATCH here, including 208 for an
                        // unknown table and 207 for an unknown column. SQL Server does not catch
                        // these name-resolution errors at the level of the TRY.
                        var te = e as TsqlException ?? MapError((SqliteException)e);
                        errorNumber = te.Number; errorMessage = te.Message; lastError = te.Number;
                        return RunList(tc.CatchStatements.Statements, output, inTry);
                    }
                case DeclareVariableStatement dv:
                    foreach (var d in dv.Declarations)
                    {
                        var t = SqlType.Parse(Translator.TypeText(d.DataType)) ?? SqlType.NVarChar(4000);
                        var v = new Variable { Type = t };
                        variables[d.VariableName.Value] = v;
                        if (d.Value != null) v.Value = Coerce(Eval(d.Value), t);
                    }
                    return Flow.Normal;
                case SetVariableStatement sv:
                {
                    if (!variables.TryGetValue(sv.Variable.Name, out var v)) throw new TsqlException(137, "Must declare the scalar variable \"" + sv.Variable.Name + "\".", 15, true);
                    ScalarExpression e = sv.Expression;
                    if (sv.AssignmentKind != AssignmentKind.Equals)
                        e = new BinaryExpression { FirstExpression = new VariableReference { Name = sv.Variable.Name }, SecondExpression = e, BinaryExpressionType = CompoundOp(sv.AssignmentKind) };
                    v.Value = Coerce(Eval(e), v.Type);
                    return Flow.Normal;
                }
                case PrintStatement ps:
                    output.Info(Values.ToStringValue(Eval(ps.Expression)) ?? "");
                    return Flow.Normal;
                case RaiseErrorStatement re:
                {
                    string msg = Values.ToStringValue(Eval(re.FirstParameter)) ?? "";
                    var args = re.OptionalParameters.Select(Eval).ToArray();
                    msg = FormatRaise(msg, args);
                    int sev = (int)Values.ToInt64(Eval(re.SecondParameter));
                    if (sev <= 10) { output.Info(msg, 50000); return Flow.Normal; }
                    // Any severity from 11 to 25 raises an ordinary statement error here, with no
                    // WITH LOG needed. SQL Server requires WITH LOG above 18 and ends the
                    // connection at 20 and above.
                    throw new TsqlException(50000, msg, (byte)Math.Min(sev, 25));
                }
                case ThrowStatement th:
                    // THROW with no arguments rethrows the last caught error even outside a CATCH
                    // block. In that place SQL Server raises error 10704 instead.
                    if (th.ErrorNumber == null) throw new TsqlException(errorNumber == 0 ? 50000 : errorNumber, errorMessage ?? "");
                    throw new TsqlException((int)Values.ToInt64(Eval(th.ErrorNumber)), Values.ToStringValue(Eval(th.Message)), 16);
                case BeginTransactionStatement _: BeginTransaction(output); return Flow.Normal;
                case CommitTransactionStatement _: CommitTransaction(output); return Flow.Normal;
                case RollbackTransactionStatement rb:
                    // While a written-to transaction is open, ROLLBACK TRANSACTION with any name
                    // goes back to the SQLite savepoint sp_<name> and keeps @@TRANCOUNT. SQL
                    // Server does this only for a name given to SAVE TRANSACTION; for the name
                    // given to BEGIN TRANSACTION it rolls back the whole transaction.
                    if (rb.Name != null && tranConn != null && SavepointExists(rb.Name)) { Catalog.Exec(tranConn, "ROLLBACK TO " + Catalog.Q("sp_" + Values.ToStringValue(rb.Name.Value))); return Flow.Normal; }
                    RollbackTransaction(output); return Flow.Normal;
                case SaveTransactionStatement sv2:
                    // SAVE TRANSACTION outside a transaction is ignored here, whereas SQL Server
                    // raises error 628.
                    if (tranCount > 0) { if (tranConn == null) BeginWrite(); Catalog.Exec(tranConn, "SAVEPOINT " + Catalog.Q("sp_" + sv2.Name.Value)); }
                    return Flow.Normal;
                case UseStatement us: Use(us.DatabaseName.Value, output); return Flow.Normal;
                case CreateDatabaseStatement cd:
                    Server.Create(cd.DatabaseName.Value);
                    Log.Write(spid, "created database " + cd.DatabaseName.Value);
                    return Flow.Normal;
                case DropDatabaseStatement dd:
                    foreach (var d in dd.Databases)
                    {
                        if (dd.IsIfExists && Server.Find(d.Value) == null) continue;
                        if (conns.TryGetValue(d.Value, out var c)) { c.Dispose(); conns.Remove(d.Value); }
                        SqliteConnection.ClearAllPools();
                        Server.Drop(d.Value);
                    }
                    return Flow.Normal;
                case CreateTableStatement ct: CreateTable(ct); return Flow.Normal;
                case AlterTableAddTableElementStatement at: AlterAdd(at); return Flow.Normal;
                case AlterTableAlterColumnStatement ac: AlterColumn(ac); return Flow.Normal;
                case AlterTableDropTableElementStatement ad: AlterDrop(ad); return Flow.Normal;
                case AlterTableRebuildStatement rb: AlterRebuild(rb); return Flow.Normal;
                case DropTableStatement dt: DropTable(dt); return Flow.Normal;
                case CreateIndexStatement ci: CreateIndex(ci); return Flow.Normal;
                case DropIndexStatement di: DropIndex(di); return Flow.Normal;
                case CreateViewStatement cv: CreateView(cv.SchemaObjectName, cv.Columns, cv.SelectStatement, false); return Flow.Normal;
                case AlterViewStatement av: CreateView(av.SchemaObjectName, av.Columns, av.SelectStatement, true); return Flow.Normal;
                case CreateOrAlterViewStatement cav: CreateView(cav.SchemaObjectName, cav.Columns, cav.SelectStatement, true); return Flow.Normal;
                case DropViewStatement dv2:
                    foreach (var o in dv2.Objects)
                    {
                        string n = Stored(o);
                        if (Catalog.Scalar(Conn(), "SELECT 1 FROM sqlite_schema WHERE type = 'view' AND name = " + Catalog.Lit(n) + " COLLATE NOCASE") == null)
                        {
                            if (dv2.IsIfExists) continue;
                            throw new TsqlException(3701, "Cannot drop the view '" + n + "', because it does not exist or you do not have permission.");
                        }
                        Catalog.Exec(Conn(), "DROP VIEW " + Catalog.Q(n));
                        Catalog.Exec(Conn(), "DELETE FROM __tsql_views WHERE name = " + Catalog.Lit(n));
                    }
                    return Flow.Normal;
                case TruncateTableStatement tt:
                {
                    string n = Stored(tt.TableName);
                    if (TableDef(n) == null) throw new TsqlException(4701, "Cannot find the object \"" + n + "\" because it does not exist or you do not have permissions.");
                    Catalog.Exec(Conn(), "DELETE FROM " + Catalog.Q(n));
                    Catalog.Exec(Conn(), "UPDATE __tsql_ident SET last = NULL WHERE tbl = " + Catalog.Lit(n));
                    return Flow.Normal;
                }
                case ProcedureStatementBodyBase pb: StoreModule(pb); return Flow.Normal;
                case TriggerStatementBody tb: StoreModule(tb); return Flow.Normal;
                case DropProcedureStatement dp: DropModules(dp.Objects, dp.IsIfExists); return Flow.Normal;
                case DropFunctionStatement df: DropModules(df.Objects, df.IsIfExists); return Flow.Normal;
                case DropTriggerStatement dtr: DropModules(dtr.Objects, dtr.IsIfExists); return Flow.Normal;
                case ExecuteStatement ex: Exec(ex, output); return Flow.Normal;
                case PredicateSetStatement pss:
                    if ((pss.Options & SetOptions.NoCount) != 0) noCount = pss.IsOn;
                    if ((pss.Options & SetOptions.XactAbort) != 0) xactAbort = pss.IsOn;
                    return Flow.Normal;
                case SetCommandStatement sc:
                    foreach (var cmd in sc.Commands.OfType<GeneralSetCommand>())
                    {
                        string val = cmd.Parameter is Literal lit ? lit.Value : Values.ToStringValue(Eval(cmd.Parameter));
                        if (cmd.CommandType == GeneralSetCommandType.DateFormat)
                        {
                            string f = (val ?? "").ToLowerInvariant();
                            if (!new[] { "mdy", "dmy", "ymd", "ydm", "myd", "dym" }.Contains(f)) throw new TsqlException(2741, "SET DATEFORMAT date order '" + val + "' is invalid.");
                            DateFormat = f;
                        }
                        else if (cmd.CommandType == GeneralSetCommandType.Language)
                        {
                            string l = (val ?? "").ToLowerInvariant();
                            // SET LANGUAGE only picks the date order here. An unknown name keeps
                            // the current order without error, and month names and messages stay
                            // as they are, unlike SQL Server.
                            DateFormat = l.StartsWith("us_english") || l == "english" ? "mdy" : l.StartsWith("portugu") || l.StartsWith("brazil") || l.StartsWith("british") || l.StartsWith("fran") || l.StartsWith("espa") || l.StartsWith("ital") || l.StartsWith("deutsch") ? "dmy" : DateFormat;
                        }
                    }
                    return Flow.Normal;
                case SetIdentityInsertStatement sii:
                {
                    string n = Stored(sii.Table);
                    var def = TableDef(n);
                    if (def == null) throw new TsqlException(208, "Invalid object name '" + n + "'.", 16, true);
                    if (def.Identity == null) throw new TsqlException(8106, "Table '" + n + "' does not have the identity property. Cannot perform SET operation.");
                    if (sii.IsOn) identityInsert.Add(n); else identityInsert.Remove(n);
                    return Flow.Normal;
                }
                case CreateSchemaStatement cs: CreateSchema(cs); return Flow.Normal;
                case CreateLoginStatement cl: CreateLogin(cl); return Flow.Normal;
                case CreateUserStatement cu: CreateUser(cu); return Flow.Normal;
                case DropUserStatement du: DropUser(du); return Flow.Normal;
                case DropLoginStatement dl: DropLogin(dl); return Flow.Normal;
                case AlterAuthorizationStatement aa: AlterAuthorization(aa); return Flow.Normal;
                case SetTransactionIsolationLevelStatement _:
                case SetRowCountStatement _:
                case SetTextSizeStatement _:
                case SetStatisticsStatement _:
                case SetOnOffStatement _:
                case SetErrorLevelStatement _:
                case DeclareCursorStatement _:
                case GrantStatement _: case RevokeStatement _: case DenyStatement _:
                case AlterLoginStatement _: case AlterUserStatement _: case AlterRoleStatement _:
                case WaitForStatement _:
                case KillStatement _:
                    // These statements change nothing here. SET ROWCOUNT limits no rows, and SET
                    // TRANSACTION ISOLATION LEVEL keeps the behavior described at BeginWrite.
                    // WAITFOR returns at once, KILL ends no session and DECLARE CURSOR makes no
                    // cursor. GRANT, REVOKE, DENY and ALTER LOGIN, USER or ROLE change no
                    // principal or permission. SQL Server would carry out each of them.
                    Log.Write(spid, "ignored: " + st.GetType().Name);
                    return Flow.Normal;
                case DbccStatement dbcc:
                    Log.Write(spid, "no-op: DBCC " + dbcc.Command);
                    if (dbcc.Command == DbccCommand.CheckIdent) DbccCheckIdent(dbcc, output);
                    else output.Info("DBCC execution completed. If DBCC printed error messages, contact your system administrator.", 2528);
                    return Flow.Normal;
                case UpdateStatisticsStatement _:
                case AlterIndexStatement _:
                case CheckpointStatement _:
                case ReconfigureStatement _:
                case CreateStatisticsStatement _:
                case DropStatisticsStatement _:
                case AlterDatabaseStatement _:
                case AlterTableConstraintModificationStatement _:
                case AlterTableSetStatement _:
                case AlterTableTriggerModificationStatement _:
                case AlterTableChangeTrackingModificationStatement _:
                case EnableDisableTriggerStatement _:
                    // DISABLE TRIGGER and ALTER TABLE ... NOCHECK CONSTRAINT leave the trigger and
                    // the constraint as they were. ALTER DATABASE changes no setting, unlike in
                    // SQL Server.
                    Log.Write(spid, "no-op: " + st.GetType().Name);
                    return Flow.Normal;
            }
            throw new TsqlException(40000, "The SQL Server stand-in does not run " + st.GetType().Name.Replace("Statement", "") + " statements.");
        }

        Flow RunNested(TSqlStatement st, IOutput output, bool inTry)
        {
            if (st is BeginEndBlockStatement be) return RunList(be.StatementList.Statements, output, inTry);
            return Run(st, output, inTry);
        }

        static BinaryExpressionType CompoundOp(AssignmentKind k)
        {
            switch (k)
            {
                case AssignmentKind.AddEquals: return BinaryExpressionType.Add;
                case AssignmentKind.SubtractEquals: return BinaryExpressionType.Subtract;
                case AssignmentKind.MultiplyEquals: return BinaryExpressionType.Multiply;
                case AssignmentKind.DivideEquals: return BinaryExpressionType.Divide;
                default: return BinaryExpressionType.Modulo;
            }
        }

        static string FormatRaise(string msg, object[] args)
        {
            int ai = 0;
            var sb = new System.Text.StringBuilder();
            for (int i = 0; i < msg.Length; i++)
            {
                if (msg[i] == '%' && i + 1 < msg.Length)
                {
                    int j = i + 1;
                    while (j < msg.Length && !char.IsLetter(msg[j])) j++;
                    if (j < msg.Length && "disuxXoO".IndexOf(msg[j]) >= 0) { sb.Append(ai < args.Length ? Values.ToStringValue(args[ai++]) : ""); i = j; continue; }
                }
                sb.Append(msg[i]);
            }
            return sb.ToString();
        }

        bool SavepointExists(IdentifierOrValueExpression name) { return name != null; }

        void Use(string db, IOutput output)
        {
            string found = Server.Find(db);
            if (found == null) throw new TsqlException(911, "Database '" + db + "' does not exist. Make sure that the name is entered correctly.");
            string old = Database;
            Database = found;
            Conn();
            output.EnvDatabase(found, old);
        }

        // ---------- transactions ----------

        public void BeginTransaction(IOutput output)
        {
            if (tranCount == 0)
            {
                tranConn = null;
                tranDescriptor = BitConverter.GetBytes(((long)spid << 32) | ++tranSeq);
                output.EnvTransaction(8, tranDescriptor, new byte[0]);
            }
            tranCount++;
        }

        /// <summary>
        /// Begins the SQLite transaction of the open T-SQL one before its first write, as BEGIN IMMEDIATE: it waits for
        /// the database's write lock and then reads the newest data. Until then each read of the transaction sees what is
        /// committed when it runs, as READ COMMITTED does, and a write after those reads does not fail on their older
        /// snapshot while another connection has written in between.
        /// </summary>
        void BeginWrite()
        {
            // The SQLite transaction covers only the database that is current at the first write.
            // A later write to another database after USE runs on that database's own connection,
            // outside the transaction, whereas a SQL Server transaction spans databases.
            tranConn = Conn();
            // BEGIN IMMEDIATE takes the write lock of the whole database file. Two open
            // transactions that write different tables or rows therefore wait for each other,
            // where SQL Server would lock only the rows they touch.
            Catalog.Exec(tranConn, "BEGIN IMMEDIATE");
        }

        /// <summary>Whether a statement writes (or reads with an update lock) before its own nested statements run.</summary>
        static bool Writes(TSqlStatement st)
        {
            switch (st)
            {
                case SelectStatement sel:
                    if (sel.Into != null) return true;
                    for (int i = Math.Max(sel.FirstTokenIndex, 0); sel.ScriptTokenStream != null && i <= sel.LastTokenIndex && i < sel.ScriptTokenStream.Count; i++)
                    {
                        string t = sel.ScriptTokenStream[i].Text;
                        if (t.Equals("UPDLOCK", StringComparison.OrdinalIgnoreCase) || t.Equals("XLOCK", StringComparison.OrdinalIgnoreCase) || t.Equals("HOLDLOCK", StringComparison.OrdinalIgnoreCase)) return true;
                    }
                    return false;
                case ExecuteStatement ex:
                    if (!(ex.ExecuteSpecification.ExecutableEntity is ExecutableProcedureReference pr)) return false;
                    string name = pr.ProcedureReference?.ProcedureReference?.Name?.BaseIdentifier?.Value ?? "";
                    return !(name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) || name.Equals("sp_getapplock", StringComparison.OrdinalIgnoreCase) || name.Equals("sp_releaseapplock", StringComparison.OrdinalIgnoreCase));
                case BeginEndBlockStatement _: case IfStatement _: case WhileStatement _: case TryCatchStatement _:
                case BreakStatement _: case ContinueStatement _: case ReturnStatement _:
                case DeclareVariableStatement _: case SetVariableStatement _: case PrintStatement _: case RaiseErrorStatement _: case ThrowStatement _:
                case TransactionStatement _: case PredicateSetStatement _: case SetCommandStatement _: case SetTransactionIsolationLevelStatement _:
                case SetRowCountStatement _: case SetOnOffStatement _: case UseStatement _:
                    return false;
            }
            return true;
        }

        public void CommitTransaction(IOutput output)
        {
            if (tranCount == 0) throw new TsqlException(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            tranCount--;
            if (tranCount == 0)
            {
                if (tranConn != null) Catalog.Exec(tranConn, "COMMIT");
                tranConn = null;
                Locks.ReleaseAll(spid, true);
                output.EnvTransaction(9, new byte[0], tranDescriptor);
            }
        }

        public void RollbackTransaction(IOutput output)
        {
            if (tranCount == 0) throw new TsqlException(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            tranCount = 0;
            if (tranConn != null) Catalog.Exec(tranConn, "ROLLBACK");
            tranConn = null;
            Locks.ReleaseAll(spid, true);
            output.EnvTransaction(10, new byte[0], tranDescriptor);
        }

        // ---------- evaluation ----------

        object Coerce(object v, SqlType t)
        {
            if (v == null || v is DBNull || t == null) return v ?? DBNull.Value;
            if (t.IsString && !(v is string)) return Values.ToStringValue(v);
            if (t.IsString) return t.Length > 0 && ((string)v).Length > t.Length ? ((string)v).Substring(0, t.Length) : v;
            return Functions.Convert(this, t.ToString(), v, -1, null, false) ?? DBNull.Value;
        }

        object Eval(ScalarExpression e)
        {
            if (e == null) return DBNull.Value;
            if (e is IntegerLiteral il && long.TryParse(il.Value, out var l)) return l;
            if (e is StringLiteral sl) return sl.Value;
            if (e is NullLiteral) return DBNull.Value;
            if (e is VariableReference vr && variables.TryGetValue(vr.Name, out var var)) return var.Value;
            var p = new Translator(this).PrepareExpression(e);
            using (var cmd = Command(p))
            {
                var r = cmd.ExecuteScalar();
                return r ?? DBNull.Value;
            }
        }

        bool Predicate(BooleanExpression b)
        {
            var p = new Translator(this).PreparePredicate(b);
            using (var cmd = Command(p))
                return Values.ToInt64(cmd.ExecuteScalar()) == 1;
        }

        SqliteCommand Command(Prepared p)
        {
            var cmd = Conn().CreateCommand();
            cmd.CommandText = p.Sql;
            lastSql = p.Sql;
            foreach (var v in p.Variables)
                cmd.Parameters.AddWithValue(v, VariableValue(v));
            return cmd;
        }

        object VariableValue(string name)
        {
            if (name.StartsWith("@__", StringComparison.Ordinal))
            {
                switch (name.Substring(3).ToLowerInvariant())
                {
                    case "rowcount": return rowCount;
                    case "identity": return identity ?? DBNull.Value;
                    case "trancount": return (long)tranCount;
                    case "error": return (long)lastError;
                    case "spid": return (long)spid;
                    case "version": return "Microsoft SQL Server 2019 (RTM) - 15.0.4096.0 (X64) (SQL Server stand-in on SQLite)";
                    case "servername": return "SQLSTANDIN";
                    case "servicename": return "MSSQLSERVER";
                    // @@LANGUAGE and @@LANGID follow the date order, so any dmy, even one set by
                    // SET DATEFORMAT dmy alone, reports Português (Brasil) and 27. In SQL Server,
                    // SET DATEFORMAT leaves the language as it is.
                    case "language": return DateFormat == "dmy" ? "Português (Brasil)" : "us_english";
                    // @@DATEFIRST is always 7 here, since no SET statement changes it.
                    case "datefirst": return 7L;
                    case "fetch_status": return -1L;
                    case "max_precision": return 38L;
                    case "error_message": return (object)errorMessage ?? DBNull.Value;
                    case "error_number": return errorNumber == 0 ? (object)DBNull.Value : (long)errorNumber;
                    // The error_severity, error_state and error_line values stay fixed at 16, 1
                    // and 1 whatever error was caught, and nestlevel stays 0 inside procedures.
                    // SQL Server reports the caught error's own values and the actual nesting
                    // depth.
                    case "error_severity": return 16L;
                    case "error_state": return 1L;
                    case "error_line": return 1L;
                    case "error_procedure": return DBNull.Value;
                    case "nestlevel": case "procid": case "options": return 0L;
                    case "textsize": return 2147483647L;
                    case "lock_timeout": return -1L;
                    case "langid": return DateFormat == "dmy" ? 27L : 0L;
                    case "microsoftversion": return 251662336L;
                    case "dbts": return 2000L;
                    case "cursor_rows": return 0L;
                }
                if (variables.TryGetValue(name, out var sv)) return sv.Value ?? DBNull.Value;
                return DBNull.Value;
            }
            if (!variables.TryGetValue(name, out var v)) throw new TsqlException(137, "Must declare the scalar variable \"" + name + "\".", 15, true);
            return v.Value ?? DBNull.Value;
        }

        // ---------- queries ----------

        void Select(SelectStatement sel, IOutput output)
        {
            var spec = sel.QueryExpression as QuerySpecification;
            if (spec != null && spec.SelectElements.Count > 0 && spec.SelectElements.All(x => x is SelectSetVariable))
            {
                SelectAssign(sel, spec);
                return;
            }
            if (sel.Into != null) { SelectInto(sel, output); return; }
            var tr = new Translator(this);
            var p = tr.Prepare(sel, sel.QueryExpression);
            var (cols, rows) = Query(p);
            rowCount = rows.Count;
            output.ResultSet(cols, rows);
            output.Done(rows.Count, !noCount);
        }

        void SelectAssign(SelectStatement sel, QuerySpecification spec)
        {
            var sets = spec.SelectElements.Cast<SelectSetVariable>().ToList();
            foreach (var sv in sets)
                if (!variables.ContainsKey(sv.Variable.Name)) throw new TsqlException(137, "Must declare the scalar variable \"" + sv.Variable.Name + "\".", 15, true);
            spec.SelectElements.Clear();
            foreach (var sv in sets)
                spec.SelectElements.Add(new SelectScalarExpression { Expression = sv.Expression });
            var p = new Translator(this).Prepare(sel, spec);
            var rows = new List<object[]>();
            using (var cmd = Command(p))
            using (var r = cmd.ExecuteReader())
                while (r.Read())
                    rows.Add(Enumerable.Range(0, sets.Count).Select(i => r.IsDBNull(i) ? DBNull.Value : r.GetValue(i)).ToArray());
            // each row assigns in turn, so SELECT @v += x adds up the rows' values
            foreach (var row in rows)
                for (int i = 0; i < sets.Count; i++)
                {
                    var v = variables[sets[i].Variable.Name];
                    if (sets[i].AssignmentKind == AssignmentKind.Equals) { v.Value = Coerce(row[i], v.Type); continue; }
                    variables["@__assigned"] = new Variable { Type = p.ColumnTypes?[i], Value = row[i] };
                    v.Value = Coerce(Eval(new BinaryExpression { FirstExpression = new VariableReference { Name = sets[i].Variable.Name }, SecondExpression = new VariableReference { Name = "@__assigned" }, BinaryExpressionType = CompoundOp(sets[i].AssignmentKind) }), v.Type);
                    variables.Remove("@__assigned");
                }
            rowCount = rows.Count;
        }

        void SelectInto(SelectStatement sel, IOutput output)
        {
            string name = Stored(sel.Into);
            sel.Into = null;
            var p = new Translator(this).Prepare(sel, sel.QueryExpression);
            var (cols, rows) = Query(p);
            if (Catalog.ObjectExists(Conn(), name)) throw new TsqlException(2714, "There is already an object named '" + name + "' in the database.");
            var def = new TableDef { Name = name };
            // A result column with no name becomes col0, col1 and so on here. SQL Server refuses
            // such a SELECT INTO with error 1038.
            foreach (var c in cols) def.Columns.Add(new ColumnDef { Name = c.Name.Length == 0 ? "col" + def.Columns.Count : c.Name, Type = c.Type.ToString() });
            Catalog.Create(Conn(), def, TranslateExpr);
            if (name.StartsWith("#")) tempTables.Add((Database, name));
            foreach (var row in rows)
            {
                using (var cmd = Conn().CreateCommand())
                {
                    cmd.CommandText = "INSERT INTO " + Catalog.Q(name) + " VALUES (" + string.Join(", ", cols.Select((c, i) => "$p" + i)) + ")";
                    for (int i = 0; i < cols.Count; i++) cmd.Parameters.AddWithValue("$p" + i, row[i] ?? DBNull.Value);
                    cmd.ExecuteNonQuery();
                }
            }
            rowCount = rows.Count;
            output.Done(rows.Count, !noCount, 0xC3);
        }

        (List<ResultColumn>, List<object[]>) Query(Prepared p)
        {
            using (var cmd = Command(p))
            using (var r = cmd.ExecuteReader())
            {
                int n = r.FieldCount;
                var cols = new List<ResultColumn>();
                var origin = ColumnOrigins(r);
                for (int i = 0; i < n; i++)
                {
                    SqlType t = null;
                    string name = r.GetName(i);
                    bool direct = false;
                    if (!p.HasStar && p.ColumnNames != null && i < p.ColumnNames.Count)
                    {
                        name = p.ColumnNames[i];
                        t = p.ColumnTypes[i];
                    }
                    if (origin[i].table != null)
                    {
                        var def = TableDef(origin[i].table);
                        var cd = def?.Column(origin[i].column);
                        if (cd != null && (t == null || p.HasStar || IsDirectColumn(p, i))) { t = cd.SqlType; direct = true; }
                    }
                    if (!direct && t == null && p.StarTypes != null) p.StarTypes.TryGetValue(name, out t);
                    if (!direct && t == null)
                    {
                        string decl = r.GetDataTypeName(i);
                        var dt = decl != null && decl.ToUpperInvariant() != decl ? SqlType.Parse(decl) : null;
                        if (dt != null && !dt.IsString && !dt.IsExactNumeric) t = dt;
                    }
                    cols.Add(new ResultColumn(name, t));
                }
                var rows = new List<object[]>();
                while (r.Read())
                {
                    var row = new object[n];
                    for (int i = 0; i < n; i++) row[i] = r.IsDBNull(i) ? DBNull.Value : r.GetValue(i);
                    rows.Add(row);
                }
                for (int i = 0; i < n; i++)
                    if (cols[i].Type == null) cols[i].Type = TypeFromValues(rows, i);
                    else if (cols[i].Type.IsString && cols[i].Type.Length == 0 && cols[i].Type.Name != "text" && cols[i].Type.Name != "ntext") cols[i].Type.Length = 1;
                return (cols, rows);
            }
        }

        static bool IsDirectColumn(Prepared p, int i) { return p.ColumnTypes == null || i >= p.ColumnTypes.Count || p.ColumnTypes[i] == null || p.ColumnNames[i] != null; }

        static System.Reflection.FieldInfo recordField;
        static System.Reflection.PropertyInfo handleProp;

        /// <summary>The table and column each result column comes from, when it is a plain column (sqlite3_column_table_name).</summary>
        static (string table, string column)[] ColumnOrigins(SqliteDataReader r)
        {
            var res = new (string, string)[r.FieldCount];
            try
            {
                if (recordField == null) recordField = typeof(SqliteDataReader).GetField("_record", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
                var rec = recordField?.GetValue(r);
                if (rec == null) return res;
                if (handleProp == null) handleProp = rec.GetType().GetProperty("Handle", System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
                var stmt = handleProp?.GetValue(rec) as SQLitePCL.sqlite3_stmt;
                if (stmt == null) return res;
                for (int i = 0; i < res.Length; i++)
                {
                    string t = SQLitePCL.raw.sqlite3_column_table_name(stmt, i).utf8_to_string();
                    string c = SQLitePCL.raw.sqlite3_column_origin_name(stmt, i).utf8_to_string();
                    if (t != null && !t.StartsWith("__")) res[i] = (t, c);
                }
            }
            catch (Exception) { }
            return res;
        }

        static SqlType TypeFromValues(List<object[]> rows, int i)
        {
            bool anyDouble = false, anyLong = false, anyString = false, anyBlob = false, unicode = false;
            long maxAbs = 0; int maxLen = 1;
            var ansi = System.Text.Encoding.GetEncoding(1252);
            foreach (var row in rows)
            {
                switch (row[i])
                {
                    case long l: anyLong = true; maxAbs = Math.Max(maxAbs, l == long.MinValue ? long.MaxValue : Math.Abs(l)); break;
                    case double _: anyDouble = true; break;
                    case string s:
                        anyString = true; maxLen = Math.Max(maxLen, s.Length);
                        if (!unicode && ansi.GetString(ansi.GetBytes(s)) != s) unicode = true;
                        break;
                    case byte[] b: anyBlob = true; maxLen = Math.Max(maxLen, b.Length); break;
                }
            }
            if (anyString) return unicode ? SqlType.NVarChar(maxLen > 4000 ? -1 : Math.Max(maxLen, 1)) : SqlType.VarChar(maxLen > 8000 ? -1 : Math.Max(maxLen, 1));
            if (anyBlob) return new SqlType("varbinary", maxLen > 8000 ? -1 : maxLen);
            if (anyDouble) return SqlType.Float;
            if (anyLong) return maxAbs > int.MaxValue ? SqlType.BigInt : SqlType.Int;
            // With no declared type to go by, a column is typed from its values, so a result with
            // no rows or only nulls is reported as int. SQL Server takes the type from the query
            // itself.
            return SqlType.Int;
        }

        // ---------- DML ----------

        static ScalarExpression WrapConvert(Translator tr, ScalarExpression v, SqlType target)
        {
            if (v == null || v is NullLiteral || v is DefaultLiteral || target == null || target.IsBinary) return v;
            if (target.IsString)
            {
                if (target.Length <= 0 || (v is StringLiteral sl && sl.Value.Length <= target.Length)) return v;
                var chk = new FunctionCall { FunctionName = new Identifier { Value = "t_chklen" } };
                chk.Parameters.Add(v);
                chk.Parameters.Add(new IntegerLiteral { Value = target.Length.ToString(CultureInfo.InvariantCulture) });
                return chk;
            }
            var src = tr.Infer(v);
            if (src != null && src.Name == target.Name && !target.IsExactNumeric) return v;
            var f = new FunctionCall { FunctionName = new Identifier { Value = "t_convert" } };
            f.Parameters.Add(new StringLiteral { Value = target.ToString() });
            f.Parameters.Add(v);
            f.Parameters.Add(new NullLiteral { Value = "NULL" });
            f.Parameters.Add(new StringLiteral { Value = src?.ToString() ?? "" });
            f.Parameters.Add(new IntegerLiteral { Value = "0" });
            return f;
        }

        static ColumnReferenceExpression ColRef(string name)
        {
            var c = new ColumnReferenceExpression { MultiPartIdentifier = new MultiPartIdentifier() };
            c.MultiPartIdentifier.Identifiers.Add(new Identifier { Value = name, QuoteType = QuoteType.SquareBracket });
            return c;
        }

        void Insert(InsertStatement ins, IOutput output)
        {
            var spec = ins.InsertSpecification;
            var target = spec.Target as NamedTableReference;
            string name = target == null ? null : Stored(target.SchemaObject);
            var def = TableDef(name);
            if (target != null && def == null && !name.StartsWith("#") && !Catalog.ObjectExists(Conn(), name))
                throw new TsqlException(208, "Invalid object name '" + name + "'.", 16, true);
            var tr = new Translator(this);
            if (def != null)
            {
                if (spec.Columns.Count == 0 && !(spec.InsertSource is ValuesInsertSource vis0 && vis0.IsDefaultValues))
                    foreach (var c in def.Columns.Where(c => c.IdentitySeed == null && c.Computed == null)) spec.Columns.Add(ColRef(c.Name));
                var id = def.Identity;
                if (id != null && !identityInsert.Contains(def.Name) && spec.Columns.Any(c => c.MultiPartIdentifier.Identifiers.Last().Value.Equals(id.Name, StringComparison.OrdinalIgnoreCase)))
                    throw new TsqlException(544, "Cannot insert explicit value for identity column in table '" + def.Name + "' when IDENTITY_INSERT is set to OFF.");
                if (spec.InsertSource is ValuesInsertSource vis && !vis.IsDefaultValues)
                {
                    foreach (var row in vis.RowValues)
                        if (row.ColumnValues.Count != spec.Columns.Count)
                            throw new TsqlException(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.", 15, true);
                    for (int i = spec.Columns.Count - 1; i >= 0; i--)
                    {
                        var cd = def.Column(spec.Columns[i].MultiPartIdentifier.Identifiers.Last().Value);
                        if (vis.RowValues.Count == 1 && vis.RowValues[0].ColumnValues[i] is DefaultLiteral)
                        {
                            spec.Columns.RemoveAt(i);
                            vis.RowValues[0].ColumnValues.RemoveAt(i);
                            continue;
                        }
                        foreach (var row in vis.RowValues)
                            row.ColumnValues[i] = WrapConvert(tr, row.ColumnValues[i], cd?.SqlType);
                    }
                    if (spec.Columns.Count == 0) vis.IsDefaultValues = true;
                }
                else if (spec.InsertSource is SelectInsertSource sis && sis.Select is QuerySpecification qs && qs.SelectElements.Count == spec.Columns.Count)
                {
                    // dates selected into date columns take the stored form too
                    for (int i = 0; i < spec.Columns.Count; i++)
                        if (qs.SelectElements[i] is SelectScalarExpression se && def.Column(spec.Columns[i].MultiPartIdentifier.Identifiers.Last().Value)?.SqlType is SqlType ct && ct.IsDate)
                            se.Expression = WrapConvert(tr, se.Expression, ct);
                }
            }
            var outputs = TakeOutput(spec);
            string ignored = def == null ? "" : IgnoredDupKeys(def, spec);
            var p = tr.Prepare(ins, null);
            p.Sql += ignored;
            int n = RunDml(p, target == null ? null : Tsql(target.SchemaObject), outputs, false, output);
            rowCount = n;
            if (ignored.Length > 0 && spec.InsertSource is ValuesInsertSource vs && n < vs.RowValues.Count) output.Info("Duplicate key was ignored.", 3604);
            if (def?.Identity != null && n > 0)
            {
                var v = Catalog.Scalar(Conn(), "SELECT " + Catalog.Q(def.Identity.Name) + " FROM " + Catalog.Q(def.Name) + " WHERE rowid = last_insert_rowid()");
                identity = v ?? DBNull.Value;
            }
            output.Done(n, !noCount, 0xC3);
        }

        void Update(UpdateStatement upd, IOutput output)
        {
            var spec = upd.UpdateSpecification;
            var tr = new Translator(this);
            var target = spec.Target as NamedTableReference;
            string name = target == null ? null : Stored(target.SchemaObject);
            if (spec.FromClause != null && target != null) name = RewriteUpdateFrom(spec, target);
            UpdateTop(spec);
            var def = TableDef(name);
            if (def != null)
                foreach (var sc in spec.SetClauses.OfType<AssignmentSetClause>())
                    if (sc.Column != null && sc.AssignmentKind == AssignmentKind.Equals)
                        sc.NewValue = WrapConvert(tr, sc.NewValue, def.Column(sc.Column.MultiPartIdentifier.Identifiers.Last().Value)?.SqlType);
            // UPDATE ... SET @variable fails here with 40000, whereas SQL Server assigns the
            // variable.
            if (spec.SetClauses.OfType<AssignmentSetClause>().Any(sc => sc.Variable != null))
                throw new TsqlException(40000, "The SQL Server stand-in does not run UPDATE ... SET @variable.");
            var outputs = TakeOutput(spec);
            var p = tr.Prepare(upd, null);
            int n = RunDml(p, (spec.Target as NamedTableReference)?.SchemaObject is SchemaObjectName so ? Tsql(so) : null, outputs, false, output);
            rowCount = n;
            output.Done(n, !noCount, 0xC5);
        }

        /// <summary>UPDATE t SET ... FROM t JOIN x ON ... becomes SQLite's UPDATE t AS a SET ... FROM x WHERE (on) AND (where).</summary>
        string RewriteUpdateFrom(UpdateSpecification spec, NamedTableReference target)
        {
            string targetName = Translator.BaseName(target.SchemaObject);
            var flat = new List<TableReference>();
            var conds = new List<BooleanExpression>();
            bool ok = true;
            void Flatten(TableReference t)
            {
                switch (t)
                {
                    case QualifiedJoin qj when qj.QualifiedJoinType == QualifiedJoinType.Inner:
                        Flatten(qj.FirstTableReference); Flatten(qj.SecondTableReference);
                        conds.Add(qj.SearchCondition);
                        break;
                    case JoinParenthesisTableReference jp: Flatten(jp.Join); break;
                    case UnqualifiedJoin uj when uj.UnqualifiedJoinType == UnqualifiedJoinType.CrossJoin:
                        Flatten(uj.FirstTableReference); Flatten(uj.SecondTableReference); break;
                    case QualifiedJoin _: case UnqualifiedJoin _: ok = false; flat.Add(t); break;
                    default: flat.Add(t); break;
                }
            }
            foreach (var t in spec.FromClause.TableReferences) Flatten(t);
            NamedTableReference match = flat.OfType<NamedTableReference>().FirstOrDefault(t => t.Alias != null && t.Alias.Value.Equals(targetName, StringComparison.OrdinalIgnoreCase))
                                        ?? flat.OfType<NamedTableReference>().FirstOrDefault(t => Translator.BaseName(t.SchemaObject).Equals(targetName, StringComparison.OrdinalIgnoreCase));
            if (match == null) return Stored(target.SchemaObject);
            // UPDATE ... FROM with a LEFT, RIGHT or FULL join or an APPLY fails here with 40000,
            // whereas SQL Server runs it.
            if (!ok) throw new TsqlException(40000, "The SQL Server stand-in runs UPDATE ... FROM only with inner joins to the updated table.");
            flat.Remove(match);
            spec.Target = new NamedTableReference { SchemaObject = match.SchemaObject, Alias = match.Alias };
            BooleanExpression where = spec.WhereClause?.SearchCondition;
            foreach (var c in conds)
                where = where == null ? c : new BooleanBinaryExpression { BinaryExpressionType = BooleanBinaryExpressionType.And, FirstExpression = new BooleanParenthesisExpression { Expression = c }, SecondExpression = new BooleanParenthesisExpression { Expression = where } };
            if (where != null) spec.WhereClause = new WhereClause { SearchCondition = where };
            if (flat.Count == 0) spec.FromClause = null;
            else
            {
                spec.FromClause = new FromClause();
                foreach (var t in flat) spec.FromClause.TableReferences.Add(t);
            }
            return Stored(match.SchemaObject);
        }

        void Delete(DeleteStatement del, IOutput output)
        {
            var spec = del.DeleteSpecification;
            DeleteThroughCte(del);
            // DELETE TOP (n) FROM t: the rows of the same query over t
            if (spec.TopRowFilter != null && spec.FromClause == null && spec.Target is NamedTableReference top)
            {
                spec.FromClause = new FromClause();
                spec.FromClause.TableReferences.Add(TableRef(top.SchemaObject, top.Alias));
            }
            if (spec.FromClause != null && spec.Target is NamedTableReference target)
            {
                // DELETE a FROM t a JOIN ... → DELETE FROM t WHERE rowid IN (SELECT a.rowid FROM t a JOIN ... WHERE ...)
                string targetName = Translator.BaseName(target.SchemaObject);
                var baseTable = target.SchemaObject;
                foreach (var nt in Translator.Descendants(spec.FromClause).OfType<NamedTableReference>())
                    if (nt.Alias != null && nt.Alias.Value.Equals(targetName, StringComparison.OrdinalIgnoreCase)) baseTable = nt.SchemaObject;
                var q = new QuerySpecification { FromClause = spec.FromClause, WhereClause = spec.WhereClause, TopRowFilter = spec.TopRowFilter };
                spec.TopRowFilter = null;
                var rid = new ColumnReferenceExpression { MultiPartIdentifier = new MultiPartIdentifier() };
                rid.MultiPartIdentifier.Identifiers.Add(new Identifier { Value = targetName, QuoteType = QuoteType.SquareBracket });
                rid.MultiPartIdentifier.Identifiers.Add(new Identifier { Value = "rowid" });
                q.SelectElements.Add(new SelectScalarExpression { Expression = rid });
                var inPred = new InPredicate { Expression = ColRef("rowid"), Subquery = new ScalarSubquery { QueryExpression = q } };
                spec.FromClause = null;
                spec.Target = new NamedTableReference { SchemaObject = baseTable };
                spec.WhereClause = new WhereClause { SearchCondition = inPred };
            }
            var outputs = TakeOutput(spec);
            var p = new Translator(this).Prepare(del, null);
            int n = RunDml(p, (spec.Target as NamedTableReference)?.SchemaObject is SchemaObjectName so ? Tsql(so) : null, outputs, true, output);
            rowCount = n;
            output.Done(n, !noCount, 0xC4);
        }

        static SchemaObjectName OneName(string n)
        {
            var so = new SchemaObjectName();
            so.Identifiers.Add(new Identifier { Value = n, QuoteType = QuoteType.SquareBracket });
            return so;
        }

        string TranslateExpr(string tsql) { return new Translator(this).TranslateExpression(tsql); }

        public static string Tsql(TSqlFragment f)
        {
            if (f == null) return null;
            new Sql160ScriptGenerator().GenerateScript(f, out string s);
            return s;
        }
    }
}
