// Stand-in for SQL Server: schemas, database users and server logins. An object of a schema other than dbo is kept
// under the SQLite name "schema.name" once CREATE SCHEMA made that schema; dbo's, and those of a schema never made,
// under their bare name. Logins live in master.
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    public static class Schemas
    {
        /// <summary>The schemas every database has, with their ids.</summary>
        static readonly string[] Fixed = { "dbo", "guest", "INFORMATION_SCHEMA", "sys" };

        public static void Ensure(SqliteConnection c)
        {
            Catalog.Exec(c, "CREATE TABLE IF NOT EXISTS __tsql_schemas (schema_id INTEGER PRIMARY KEY, name TEXT NOT NULL UNIQUE COLLATE NOCASE, principal_id INTEGER NOT NULL)");
            Catalog.Exec(c, "CREATE TABLE IF NOT EXISTS __tsql_users (uid INTEGER PRIMARY KEY, name TEXT NOT NULL UNIQUE COLLATE NOCASE, login TEXT)");
            Catalog.Exec(c, "CREATE TABLE IF NOT EXISTS __tsql_logins (name TEXT PRIMARY KEY COLLATE NOCASE, dbname TEXT, createdate TEXT)");
            c.CreateFunction("t_objschema", (string n) => n == null ? null : n.Contains('.') ? n.Substring(0, n.IndexOf('.')) : "dbo", true);
            c.CreateFunction("t_objbase", (string n) => n == null ? null : n.Substring(n.IndexOf('.') + 1), true);
            c.CreateFunction("t_objname", (string n) => { if (n == null) return null; var (sc, b) = Split(n); return IsDbo(sc) ? b : sc + "." + b; }, true);
        }

        /// <summary>The schema_id of the object a SQLite name stands for (SQL over the expression n).</summary>
        public static string Sid(string n)
        {
            return "coalesce((SELECT s_.schema_id FROM main.__tsql_schemas s_ WHERE s_.name = t_objschema(" + n + ")), 1)";
        }

        static bool IsDbo(string schema) { return string.IsNullOrEmpty(schema) || schema.Equals("dbo", StringComparison.OrdinalIgnoreCase); }

        /// <summary>A name as written ('x', 'dbo.x', '[crm].[x]', 'db.crm.x', 'db..x'): its schema (null when none) and base name.</summary>
        public static (string schema, string name) Split(string written)
        {
            var parts = new List<string>();
            var cur = new System.Text.StringBuilder();
            for (int i = 0; i < written.Length; i++)
            {
                char ch = written[i];
                if (ch == '[' || ch == '"')
                {
                    char end = ch == '[' ? ']' : '"';
                    for (i++; i < written.Length; i++)
                    {
                        if (written[i] == end && i + 1 < written.Length && written[i + 1] == end) { cur.Append(end); i++; }
                        else if (written[i] == end) break;
                        else cur.Append(written[i]);
                    }
                }
                else if (ch == '.') { parts.Add(cur.ToString()); cur.Clear(); }
                else cur.Append(ch);
            }
            parts.Add(cur.ToString());
            string name = parts[parts.Count - 1].Trim(), schema = parts.Count > 1 ? parts[parts.Count - 2].Trim() : null;
            return (string.IsNullOrEmpty(schema) ? null : schema, name);
        }

        /// <summary>A SQLite name as SQL Server writes it in messages: schema.name.</summary>
        public static string Display(string stored) { return stored.Contains('.') ? stored : "dbo." + stored; }

        public static long? FixedId(string name)
        {
            int i = Array.FindIndex(Fixed, f => f.Equals(name, StringComparison.OrdinalIgnoreCase));
            return i < 0 ? (long?)null : i + 1;
        }

        public static string FixedSchemasSql()
        {
            // Only the four fixed schemas are listed. SQL Server's sys.schemas also holds the
            // fixed database role schemas, such as db_owner.
            return string.Join(" UNION ALL ", Fixed.Select((f, i) => "SELECT " + (i + 1) + " AS schema_id, '" + f + "' AS name, " + (i + 1) + " AS principal_id"));
        }
    }

    public sealed partial class Session
    {
        /// <summary>The SQLite name of the object schema.name (a schema never made keeps its objects under the bare name).</summary>
        public string Stored(string schema, string name)
        {
            name = name.TrimEnd(' ');
            if (string.IsNullOrEmpty(schema) || schema.Equals("dbo", StringComparison.OrdinalIgnoreCase) || name.StartsWith("#")) return name;
            var made = Catalog.Scalar(Conn(), "SELECT name FROM __tsql_schemas WHERE name = " + Catalog.Lit(schema)) as string;
            // A schema that CREATE SCHEMA never made falls back to the bare dbo name here, so
            // CREATE TABLE crm.x with no schema crm makes dbo's x. SQL Server fails instead with
            // error 2760.
            return made == null ? name : made + "." + name;
        }

        public string Stored(SchemaObjectName so) { return so?.BaseIdentifier == null ? null : Stored(so.SchemaIdentifier?.Value, so.BaseIdentifier.Value); }

        /// <summary>The SQLite name of an object named as written in a string ('crm.x', '[dbo].[x]').</summary>
        public string StoredWritten(string written)
        {
            var (schema, name) = Schemas.Split(written);
            return Stored(schema, name);
        }

        public long? SchemaId(string name)
        {
            return Schemas.FixedId(name) ?? Catalog.Scalar(Conn(), "SELECT schema_id FROM __tsql_schemas WHERE name = " + Catalog.Lit(name)) as long?;
        }

        public List<(long id, string name)> SchemaList()
        {
            var list = new List<(long, string)>();
            using (var cmd = Conn().CreateCommand())
            {
                cmd.CommandText = "SELECT schema_id, name FROM sys_schemas ORDER BY schema_id";
                using (var r = cmd.ExecuteReader()) while (r.Read()) list.Add((r.GetInt64(0), r.GetString(1)));
            }
            return list;
        }

        long UserId(string name)
        {
            if (name.Equals("dbo", StringComparison.OrdinalIgnoreCase)) return 1;
            return Catalog.Scalar(Conn(), "SELECT uid FROM __tsql_users WHERE name = " + Catalog.Lit(name)) as long?
                ?? throw new TsqlException(15151, "Cannot find the user '" + name + "', because it does not exist or you do not have permission.");
        }

        bool LoginExists(string name)
        {
            return name.Equals("sa", StringComparison.OrdinalIgnoreCase) || Catalog.Scalar(Conn("master"), "SELECT 1 FROM __tsql_logins WHERE name = " + Catalog.Lit(name)) != null;
        }

        void CreateSchema(CreateSchemaStatement cs)
        {
            string n = cs.Name.Value;
            if (SchemaId(n) != null) throw new TsqlException(2714, "There is already an object named '" + n + "' in the database.");
            long owner = cs.Owner == null ? 1 : UserId(cs.Owner.Value);
            Catalog.Exec(Conn(), "INSERT INTO __tsql_schemas (schema_id, name, principal_id) SELECT max(4, coalesce(max(schema_id), 4)) + 1, " + Catalog.Lit(n) + ", " + owner + " FROM __tsql_schemas");
            Log.Write(spid, "created schema " + n);
        }

        void CreateLogin(CreateLoginStatement cl)
        {
            string n = cl.Name.Value;
            if (LoginExists(n)) throw new TsqlException(15025, "The server principal '" + n + "' already exists.");
            // Only the name, the default database and the creation time are kept. The password is
            // neither stored nor checked, whereas SQL Server keeps a hash of it.
            var db = (cl.Source as PasswordCreateLoginSource)?.Options.OfType<IdentifierPrincipalOption>().FirstOrDefault(o => o.OptionKind == PrincipalOptionKind.DefaultDatabase)?.Identifier.Value;
            using (var cmd = Conn("master").CreateCommand())
            {
                cmd.CommandText = "INSERT INTO __tsql_logins (name, dbname, createdate) VALUES ($n, $d, $c)";
                cmd.Parameters.AddWithValue("$n", n);
                cmd.Parameters.AddWithValue("$d", db ?? "master");
                cmd.Parameters.AddWithValue("$c", Values.FormatDate(new DateTime(DateTime.Now.Ticks - DateTime.Now.Ticks % TimeSpan.TicksPerSecond)));
                cmd.ExecuteNonQuery();
            }
        }

        void CreateUser(CreateUserStatement cu)
        {
            string n = cu.Name.Value;
            if (Schemas.FixedId(n) != null || Catalog.Scalar(Conn(), "SELECT 1 FROM __tsql_users WHERE name = " + Catalog.Lit(n)) != null)
                throw new TsqlException(15023, "User, group, or role '" + n + "' already exists in the current database.");
            string login = cu.UserLoginOption == null ? n : cu.UserLoginOption.UserLoginOptionType == UserLoginOptionType.WithoutLogin ? null : cu.UserLoginOption.Identifier?.Value;
            if (login != null && !LoginExists(login)) throw new TsqlException(15007, "'" + login + "' is not a valid login or you do not have permission.");
            Catalog.Exec(Conn(), "INSERT INTO __tsql_users (uid, name, login) SELECT max(4, coalesce(max(uid), 4)) + 1, " + Catalog.Lit(n) + ", " + Catalog.Lit(login) + " FROM __tsql_users");
        }

        void DropUser(DropUserStatement du)
        {
            // A user that owns a schema is dropped here all the same, which leaves that schema's
            // principal_id naming no user. SQL Server refuses such a drop with error 15138.
            if (Catalog.Scalar(Conn(), "SELECT 1 FROM __tsql_users WHERE name = " + Catalog.Lit(du.Name.Value)) == null)
            {
                if (du.IsIfExists) return;
                throw new TsqlException(15151, "Cannot drop the user '" + du.Name.Value + "', because it does not exist or you do not have permission.");
            }
            Catalog.Exec(Conn(), "DELETE FROM __tsql_users WHERE name = " + Catalog.Lit(du.Name.Value));
        }

        void DropLogin(DropLoginStatement dl)
        {
            if (Catalog.Scalar(Conn("master"), "SELECT 1 FROM __tsql_logins WHERE name = " + Catalog.Lit(dl.Name.Value)) == null)
            {
                if (dl.IsIfExists) return;
                throw new TsqlException(15151, "Cannot drop the login '" + dl.Name.Value + "', because it does not exist or you do not have permission.");
            }
            Catalog.Exec(Conn("master"), "DELETE FROM __tsql_logins WHERE name = " + Catalog.Lit(dl.Name.Value));
        }

        /// <summary>ALTER AUTHORIZATION ON SCHEMA::x TO user makes the user the schema's owner; on other objects it is taken as is.</summary>
        void AlterAuthorization(AlterAuthorizationStatement aa)
        {
            // Only schemas change owner here. ALTER AUTHORIZATION on a table, database or any
            // other object is accepted and ignored, whereas SQL Server changes that object's
            // owner.
            if (aa.SecurityTargetObject.ObjectKind != SecurityObjectKind.Schema) return;
            string n = aa.SecurityTargetObject.ObjectName.MultiPartIdentifier.Identifiers.Last().Value;
            if (SchemaId(n) == null) throw new TsqlException(15151, "Cannot find the schema '" + n + "', because it does not exist or you do not have permission.");
            long owner = aa.ToSchemaOwner ? 1 : UserId(aa.PrincipalName.Value);
            Catalog.Exec(Conn(), "UPDATE __tsql_schemas SET principal_id = " + owner + " WHERE name = " + Catalog.Lit(n));
        }

        /// <summary>sys.syslogins of every database lists master's logins (and sa).</summary>
        public void RefreshLogins()
        {
            var c = Conn();
            Catalog.Exec(c, "DELETE FROM temp.sys_syslogins");
            var rows = new List<object[]> { new object[] { "sa", "master", "2000-01-01 00:00:00.000" } };
            using (var cmd = Conn("master").CreateCommand())
            {
                cmd.CommandText = "SELECT name, dbname, createdate FROM __tsql_logins ORDER BY createdate";
                using (var r = cmd.ExecuteReader())
                    while (r.Read()) rows.Add(new object[] { r.GetString(0), r.IsDBNull(1) ? "master" : r.GetString(1), r.GetString(2) });
            }
            foreach (var row in rows)
                using (var cmd = c.CreateCommand())
                {
                    cmd.CommandText = "INSERT INTO temp.sys_syslogins VALUES ($n, $n, $d, $c, $c, 'us_english', 1, 0, 0, $s)";
                    cmd.Parameters.AddWithValue("$n", row[0]);
                    cmd.Parameters.AddWithValue("$d", row[1]);
                    cmd.Parameters.AddWithValue("$c", row[2]);
                    cmd.Parameters.AddWithValue("$s", "sa".Equals(row[0]) ? 1 : 0);
                    cmd.ExecuteNonQuery();
                }
        }
    }

    public sealed partial class Translator
    {
        /// <summary>The SQLite name of the object a string names ('crm.X', '[dbo].[X]'): worked out here from a literal,
        /// from any other string when the query runs.</summary>
        ScalarExpression StoredName(ScalarExpression written)
        {
            if (written is StringLiteral sl) return Str(s.StoredWritten(sl.Value));
            return Template("CASE WHEN EXISTS (SELECT 1 FROM __tsql_schemas WHERE name = t_objschema(t_objname(@__a0))) THEN t_objname(@__a0) ELSE t_objbase(t_objname(@__a0)) END", written);
        }

        /// <summary>SCHEMA_NAME(id), or SCHEMA_ID(name): the schemas of the database as a CASE over the argument (a
        /// subquery of sys.schemas would read the argument's column from sys.schemas itself).</summary>
        ScalarExpression SchemaLookup(ScalarExpression arg, bool byId)
        {
            var c = new SimpleCaseExpression { InputExpression = byId ? arg : Call("t_upper", arg) };
            foreach (var (id, name) in s.SchemaList())
                c.WhenClauses.Add(new SimpleWhenClause
                {
                    WhenExpression = byId ? new IntegerLiteral { Value = id.ToString() } : (ScalarExpression)Str(name.ToUpperInvariant()),
                    ThenExpression = byId ? Str(name) : (ScalarExpression)new IntegerLiteral { Value = id.ToString() },
                });
            return new ParenthesisExpression { Expression = c };
        }
    }
}
