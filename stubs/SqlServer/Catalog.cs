// Stand-in for SQL Server: the table catalog kept inside each SQLite file (declared T-SQL types, identity,
// defaults, constraints, indexes; the types of views' columns), the SQLite tables built from it, and the sys.* /
// INFORMATION_SCHEMA views.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.Json;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    public sealed class ColumnDef
    {
        public string Name { get; set; }
        public string Type { get; set; }
        public bool Nullable { get; set; } = true;
        public string Default { get; set; }        // T-SQL expression text
        public string DefaultName { get; set; }
        public long? IdentitySeed { get; set; }
        public long? IdentityIncr { get; set; }
        public string Computed { get; set; }       // T-SQL expression text (kept, stored as NULL)

        /// <summary>
        /// When SqlType.Parse gives null for the declared Type, the column is treated as
        /// nvarchar(4000), whereas SQL Server refuses a column of a type it does not know.
        /// </summary>
        public SqlType SqlType { get { return SqlServerStandIn.SqlType.Parse(Type) ?? SqlServerStandIn.SqlType.NVarChar(4000); } }
    }

    public sealed class ConstraintDef
    {
        public string Name { get; set; }
        public string Kind { get; set; }            // PK, UQ, FK, CK
        public List<string> Columns { get; set; } = new List<string>();
        public string Check { get; set; }           // T-SQL text
        public string RefTable { get; set; }
        public List<string> RefColumns { get; set; } = new List<string>();
        /// <summary>IGNORE_DUP_KEY: an insert skips a row whose key is taken.</summary>
        public bool IgnoreDupKey { get; set; }
    }

    public sealed class IndexDef
    {
        public string Name { get; set; }
        public bool Unique { get; set; }
        public List<string> Columns { get; set; } = new List<string>();
        public bool IgnoreDupKey { get; set; }
    }

    public sealed class TableDef
    {
        public string Name { get; set; }
        public List<ColumnDef> Columns { get; set; } = new List<ColumnDef>();
        public List<ConstraintDef> Constraints { get; set; } = new List<ConstraintDef>();
        public List<IndexDef> Indexes { get; set; } = new List<IndexDef>();

        public ColumnDef Column(string name)
        {
            return Columns.FirstOrDefault(c => c.Name.Equals(name, StringComparison.OrdinalIgnoreCase));
        }

        public ColumnDef Identity { get { return Columns.FirstOrDefault(c => c.IdentitySeed.HasValue); } }
    }

    public static class Catalog
    {
        static readonly JsonSerializerOptions Json = new JsonSerializerOptions { WriteIndented = false };

        public static string Q(string name) { return "\"" + name.Replace("\"", "\"\"") + "\""; }
        public static string Lit(string s) { return s == null ? "NULL" : "'" + s.Replace("'", "''") + "'"; }

        public static void Ensure(SqliteConnection c)
        {
            Exec(c, "CREATE TABLE IF NOT EXISTS __tsql_tables (name TEXT PRIMARY KEY COLLATE NOCASE, def TEXT NOT NULL)");
            Exec(c, "CREATE TABLE IF NOT EXISTS __tsql_ident (tbl TEXT PRIMARY KEY COLLATE NOCASE, seed INTEGER, incr INTEGER, last INTEGER)");
            Exec(c, "CREATE TABLE IF NOT EXISTS __tsql_modules (name TEXT PRIMARY KEY COLLATE NOCASE, type TEXT, definition TEXT)");
            Exec(c, "CREATE TABLE IF NOT EXISTS __tsql_views (name TEXT PRIMARY KEY COLLATE NOCASE, def TEXT NOT NULL)");
            Schemas.Ensure(c);
        }

        public static void Exec(SqliteConnection c, string sql)
        {
            using (var cmd = c.CreateCommand()) { cmd.CommandText = sql; cmd.ExecuteNonQuery(); }
        }

        public static object Scalar(SqliteConnection c, string sql)
        {
            using (var cmd = c.CreateCommand()) { cmd.CommandText = sql; return cmd.ExecuteScalar(); }
        }

        /// <summary>A table's definition, or (store __tsql_views) a view's columns of known T-SQL type, as its select
        /// gives them (SQLite keeps none for an expression).</summary>
        public static TableDef Get(SqliteConnection c, string table, string store = "__tsql_tables")
        {
            using (var cmd = c.CreateCommand())
            {
                cmd.CommandText = "SELECT def FROM " + store + " WHERE name = $n";
                cmd.Parameters.AddWithValue("$n", table);
                var r = cmd.ExecuteScalar() as string;
                return r == null ? null : JsonSerializer.Deserialize<TableDef>(r, Json);
            }
        }

        public static List<TableDef> All(SqliteConnection c)
        {
            var list = new List<TableDef>();
            using (var cmd = c.CreateCommand())
            {
                cmd.CommandText = "SELECT def FROM __tsql_tables";
                using (var r = cmd.ExecuteReader())
                    while (r.Read()) list.Add(JsonSerializer.Deserialize<TableDef>(r.GetString(0), Json));
            }
            return list;
        }

        public static bool ObjectExists(SqliteConnection c, string name)
        {
            using (var cmd = c.CreateCommand())
            {
                cmd.CommandText = "SELECT 1 FROM sqlite_schema WHERE name = $n COLLATE NOCASE AND type IN ('table','view')";
                cmd.Parameters.AddWithValue("$n", name);
                return cmd.ExecuteScalar() != null;
            }
        }

        static void Save(SqliteConnection c, TableDef t, string store = "__tsql_tables")
        {
            using (var cmd = c.CreateCommand())
            {
                cmd.CommandText = "INSERT OR REPLACE INTO " + store + " (name, def) VALUES ($n, $d)";
                cmd.Parameters.AddWithValue("$n", t.Name);
                cmd.Parameters.AddWithValue("$d", JsonSerializer.Serialize(t, Json));
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>Creates a new table from its definition.</summary>
        public static void Create(SqliteConnection c, TableDef t, Func<string, string> translateExpr)
        {
            Exec(c, CreateSql(t, t.Name, translateExpr));
            AfterCreate(c, t);
        }

        static void AfterCreate(SqliteConnection c, TableDef t)
        {
            foreach (var ix in t.Indexes) CreateIndex(c, t, ix);
            var id = t.Identity;
            Exec(c, "DELETE FROM __tsql_ident WHERE tbl = " + Lit(t.Name));
            if (id != null)
            {
                Exec(c, "INSERT INTO __tsql_ident (tbl, seed, incr, last) VALUES (" + Lit(t.Name) + ", " + id.IdentitySeed + ", " + id.IdentityIncr + ", NULL)");
                string tn = Lit(t.Name);
                // Unlike SQL Server, which gives a row its identity as the row is inserted, this
                // trigger writes the value with an UPDATE just afterwards. With seed 1 and
                // increment 1, the counter goes from NULL to coalesce(NULL + 1, 1) = 1 for the
                // first row, then to 2, 3 and so on.
                Exec(c, "CREATE TRIGGER " + Q(t.Name + "__ident") + " AFTER INSERT ON " + Q(t.Name) + " FOR EACH ROW WHEN NEW." + Q(id.Name) + " IS NULL BEGIN " +
                        "UPDATE __tsql_ident SET last = coalesce(last + incr, seed) WHERE tbl = " + tn + "; " +
                        "UPDATE " + Q(t.Name) + " SET " + Q(id.Name) + " = (SELECT last FROM __tsql_ident WHERE tbl = " + tn + ") WHERE rowid = NEW.rowid; END");
                Exec(c, "CREATE TRIGGER " + Q(t.Name + "__identset") + " AFTER INSERT ON " + Q(t.Name) + " FOR EACH ROW WHEN NEW." + Q(id.Name) + " IS NOT NULL BEGIN " +
                        "UPDATE __tsql_ident SET last = CASE WHEN last IS NULL OR (incr > 0 AND NEW." + Q(id.Name) + " > last) OR (incr < 0 AND NEW." + Q(id.Name) + " < last) THEN NEW." + Q(id.Name) + " ELSE last END WHERE tbl = " + tn + "; END");
            }
            Save(c, t);
        }

        public static void CreateIndex(SqliteConnection c, TableDef t, IndexDef ix)
        {
            Exec(c, "CREATE " + (ix.Unique ? "UNIQUE " : "") + "INDEX " + Q(t.Name + "__" + ix.Name) + " ON " + Q(t.Name) + " (" +
                    string.Join(", ", ix.Columns.Select(Q)) + ")");
        }

        public static void SaveDef(SqliteConnection c, TableDef t, string store = "__tsql_tables") { Save(c, t, store); }

        static string CreateSql(TableDef t, string sqliteName, Func<string, string> translateExpr)
        {
            var sb = new StringBuilder();
            sb.Append("CREATE TABLE ").Append(Q(sqliteName)).Append(" (");
            bool first = true;
            foreach (var col in t.Columns)
            {
                if (!first) sb.Append(", ");
                first = false;
                var st = col.SqlType;
                sb.Append(Q(col.Name)).Append(' ').Append(st.ToString().Replace("(max)", "(-1)"));
                if (st.IsString || st.Name == "uniqueidentifier") sb.Append(" COLLATE TSQLCI");
                // An identity column is left nullable in SQLite so that a row can arrive without
                // it and the trigger can fill it in; SQL Server never lets an identity column hold
                // NULL.
                if (!col.Nullable && col.IdentitySeed == null) sb.Append(" NOT NULL");
                if (col.Default != null)
                {
                    // A default or check for which translateExpr gives null is left off the SQLite
                    // table, so nothing fills or enforces it, although the catalog and the sys
                    // views still list it.
                    string d = translateExpr(col.Default);
                    if (d != null) sb.Append(" DEFAULT (").Append(d).Append(')');
                }
            }
            foreach (var k in t.Constraints)
            {
                // Foreign keys are kept in the catalog and shown in sys_foreign_keys but are never
                // declared on the SQLite table, so no reference is checked on insert, update or
                // delete, whereas SQL Server enforces them.
                if (k.Kind == "PK" || k.Kind == "UQ")
                    sb.Append(", ").Append(k.Kind == "PK" ? "PRIMARY KEY (" : "UNIQUE (").Append(string.Join(", ", k.Columns.Select(Q))).Append(')');
                else if (k.Kind == "CK" && k.Check != null)
                {
                    string e = translateExpr(k.Check);
                    if (e != null) sb.Append(", CONSTRAINT ").Append(Q(k.Name)).Append(" CHECK (").Append(e).Append(')');
                }
            }
            sb.Append(')');
            return sb.ToString();
        }

        /// <summary>
        /// Replaces a table by one built from a new definition and copies its rows (SQLite can't alter most
        /// things in place). copy maps each new column to the expression over the old table it is filled from.
        /// </summary>
        public static void Rebuild(SqliteConnection c, TableDef oldDef, TableDef newDef, Dictionary<string, string> copy, Func<string, string> translateExpr)
        {
            string tmp = "__rebuild_" + newDef.Name;
            Exec(c, "SAVEPOINT rebuild");
            try
            {
                Exec(c, "DROP TABLE IF EXISTS " + Q(tmp));
                Exec(c, CreateSql(newDef, tmp, translateExpr));
                var cols = newDef.Columns.Where(col => copy.ContainsKey(col.Name)).ToList();
                if (cols.Count > 0)
                {
                    var ordered = oldDef.Identity != null ? " ORDER BY " + Q(oldDef.Identity.Name) : " ORDER BY rowid";
                    Exec(c, "INSERT INTO " + Q(tmp) + " (" + string.Join(", ", cols.Select(col => Q(col.Name))) + ") SELECT " +
                            string.Join(", ", cols.Select(col => copy[col.Name])) + " FROM " + Q(oldDef.Name) + ordered);
                }
                else
                {
                    long n = (long)Scalar(c, "SELECT count(*) FROM " + Q(oldDef.Name));
                    for (long i = 0; i < n; i++) Exec(c, "INSERT INTO " + Q(tmp) + " DEFAULT VALUES");
                }
                long lastIdent = -1;
                bool hadIdent = false;
                if (oldDef.Identity != null && newDef.Identity != null)
                {
                    var v = Scalar(c, "SELECT last FROM __tsql_ident WHERE tbl = " + Lit(oldDef.Name));
                    if (v is long l) { lastIdent = l; hadIdent = true; }
                }
                Exec(c, "DROP TABLE " + Q(oldDef.Name));
                Exec(c, "DELETE FROM __tsql_tables WHERE name = " + Lit(oldDef.Name));
                Exec(c, "DELETE FROM __tsql_ident WHERE tbl = " + Lit(oldDef.Name));
                Exec(c, "ALTER TABLE " + Q(tmp) + " RENAME TO " + Q(newDef.Name));
                AfterCreate(c, newDef);
                var id = newDef.Identity;
                if (id != null)
                {
                    // rows copied in get the next identity values; a kept identity keeps its counter
                    if (copy.ContainsKey(id.Name))
                    {
                        Exec(c, "UPDATE __tsql_ident SET last = (SELECT max(" + Q(id.Name) + ") FROM " + Q(newDef.Name) + ") WHERE tbl = " + Lit(newDef.Name));
                        if (hadIdent) Exec(c, "UPDATE __tsql_ident SET last = max(coalesce(last, " + lastIdent + "), " + lastIdent + ") WHERE tbl = " + Lit(newDef.Name));
                    }
                    else
                    {
                        Exec(c, "UPDATE " + Q(newDef.Name) + " SET " + Q(id.Name) + " = " + id.IdentitySeed + " + (rowid - (SELECT min(rowid) FROM " + Q(newDef.Name) + ")) * " + id.IdentityIncr);
                        Exec(c, "UPDATE __tsql_ident SET last = (SELECT " + (id.IdentityIncr > 0 ? "max" : "min") + "(" + Q(id.Name) + ") FROM " + Q(newDef.Name) + ") WHERE tbl = " + Lit(newDef.Name));
                    }
                }
                Exec(c, "RELEASE rebuild");
            }
            catch
            {
                Exec(c, "ROLLBACK TO rebuild");
                Exec(c, "RELEASE rebuild");
                throw;
            }
        }

        /// <summary>
        /// The drop goes ahead even when another table's foreign key references this one, which SQL
        /// Server refuses; SQLite removes the table's indexes and identity triggers along with it.
        /// </summary>
        public static void Drop(SqliteConnection c, string table)
        {
            Exec(c, "DROP TABLE " + Q(table));
            Exec(c, "DELETE FROM __tsql_tables WHERE name = " + Lit(table));
            Exec(c, "DELETE FROM __tsql_ident WHERE tbl = " + Lit(table));
        }

        /// <summary>sys.* and INFORMATION_SCHEMA as temporary views of each connection.</summary>
        public static void CreateSystemViews(SqliteConnection c, string dbName)
        {
            // The views are named with an underscore (sys_tables, information_schema_columns)
            // rather than SQL Server's dotted sys.tables, since SQLite would read the part before
            // a dot as the name of an attached database.
            string cols = "json_each(t.def, '$.Columns')";
            // These views differ from SQL Server in several ways. Every object shows the same
            // fixed create_date and modify_date. sys_columns gives default_object_id 0 even for a
            // column with a default. Foreign keys and triggers never show as disabled. Every PK or
            // UQ constraint appears in sys_indexes as clustered index 1, whereas SQL Server allows
            // only one clustered index per table. sysfiles and sys_dm_db_index_physical_stats
            // return no rows. Every process shows login sa with no host or program name.
            string views = @"
CREATE TEMP VIEW IF NOT EXISTS sys_tables AS SELECT t_objid(t.name) AS object_id, t_objbase(t.name) COLLATE TSQLCI AS name, " + Schemas.Sid("t.name") + @" AS schema_id, 0 AS principal_id, 0 AS parent_object_id, 'U' AS type, 'USER_TABLE' AS type_desc, '2000-01-01 00:00:00.000' AS create_date, '2000-01-01 00:00:00.000' AS modify_date, 0 AS is_ms_shipped FROM main.__tsql_tables t;
CREATE TEMP VIEW IF NOT EXISTS sys_views AS SELECT t_objid(m.name) AS object_id, t_objbase(m.name) COLLATE TSQLCI AS name, " + Schemas.Sid("m.name") + @" AS schema_id, 0 AS parent_object_id, 'V' AS type, 'VIEW' AS type_desc FROM main.sqlite_schema m WHERE m.type = 'view';
CREATE TEMP VIEW IF NOT EXISTS sys_key_constraints AS SELECT t_objid(json_extract(k.value, '$.Name')) AS object_id, json_extract(k.value, '$.Name') COLLATE TSQLCI AS name, " + Schemas.Sid("t.name") + @" AS schema_id, t_objid(t.name) AS parent_object_id, json_extract(k.value, '$.Kind') AS type, CASE json_extract(k.value, '$.Kind') WHEN 'PK' THEN 'PRIMARY_KEY_CONSTRAINT' ELSE 'UNIQUE_CONSTRAINT' END AS type_desc, 1 AS unique_index_id FROM main.__tsql_tables t, json_each(t.def, '$.Constraints') k WHERE json_extract(k.value, '$.Kind') IN ('PK', 'UQ');
CREATE TEMP VIEW IF NOT EXISTS sys_foreign_keys AS SELECT t_objid(json_extract(k.value, '$.Name')) AS object_id, json_extract(k.value, '$.Name') COLLATE TSQLCI AS name, " + Schemas.Sid("t.name") + @" AS schema_id, t_objid(t.name) AS parent_object_id, t_objid(json_extract(k.value, '$.RefTable')) AS referenced_object_id, 'F' AS type, 'FOREIGN_KEY_CONSTRAINT' AS type_desc, 0 AS is_disabled FROM main.__tsql_tables t, json_each(t.def, '$.Constraints') k WHERE json_extract(k.value, '$.Kind') = 'FK';
CREATE TEMP VIEW IF NOT EXISTS sys_check_constraints AS SELECT t_objid(json_extract(k.value, '$.Name')) AS object_id, json_extract(k.value, '$.Name') COLLATE TSQLCI AS name, " + Schemas.Sid("t.name") + @" AS schema_id, t_objid(t.name) AS parent_object_id, 'C' AS type, 'CHECK_CONSTRAINT' AS type_desc, json_extract(k.value, '$.Check') AS definition FROM main.__tsql_tables t, json_each(t.def, '$.Constraints') k WHERE json_extract(k.value, '$.Kind') = 'CK';
CREATE TEMP VIEW IF NOT EXISTS sys_default_constraints AS SELECT t_objid(coalesce(json_extract(c.value, '$.DefaultName'), 'DF__' || t.name || '__' || json_extract(c.value, '$.Name'))) AS object_id, coalesce(json_extract(c.value, '$.DefaultName'), 'DF__' || t.name || '__' || json_extract(c.value, '$.Name')) COLLATE TSQLCI AS name, " + Schemas.Sid("t.name") + @" AS schema_id, t_objid(t.name) AS parent_object_id, c.key + 1 AS parent_column_id, 'D' AS type, 'DEFAULT_CONSTRAINT' AS type_desc, '(' || json_extract(c.value, '$.Default') || ')' AS definition FROM main.__tsql_tables t, " + cols + @" c WHERE json_extract(c.value, '$.Default') IS NOT NULL;
CREATE TEMP VIEW IF NOT EXISTS sys_objects AS
  SELECT object_id, name, schema_id, parent_object_id, type, type_desc, '2000-01-01 00:00:00.000' AS create_date, '2000-01-01 00:00:00.000' AS modify_date, 0 AS is_ms_shipped FROM sys_tables
  UNION ALL SELECT object_id, name, schema_id, parent_object_id, type, type_desc, '2000-01-01 00:00:00.000', '2000-01-01 00:00:00.000', 0 FROM sys_views
  UNION ALL SELECT object_id, name, schema_id, parent_object_id, type, type_desc, '2000-01-01 00:00:00.000', '2000-01-01 00:00:00.000', 0 FROM sys_key_constraints
  UNION ALL SELECT object_id, name, schema_id, parent_object_id, type, type_desc, '2000-01-01 00:00:00.000', '2000-01-01 00:00:00.000', 0 FROM sys_foreign_keys
  UNION ALL SELECT object_id, name, schema_id, parent_object_id, type, type_desc, '2000-01-01 00:00:00.000', '2000-01-01 00:00:00.000', 0 FROM sys_check_constraints
  UNION ALL SELECT object_id, name, schema_id, parent_object_id, type, type_desc, '2000-01-01 00:00:00.000', '2000-01-01 00:00:00.000', 0 FROM sys_default_constraints
  UNION ALL SELECT t_objid(m.name), t_objbase(m.name) COLLATE TSQLCI, " + Schemas.Sid("m.name") + @", 0, m.type, CASE m.type WHEN 'P' THEN 'SQL_STORED_PROCEDURE' WHEN 'TR' THEN 'SQL_TRIGGER' ELSE 'SQL_SCALAR_FUNCTION' END, '2000-01-01 00:00:00.000', '2000-01-01 00:00:00.000', 0 FROM main.__tsql_modules m;
CREATE TEMP VIEW IF NOT EXISTS sys_all_objects AS SELECT * FROM sys_objects;
CREATE TEMP VIEW IF NOT EXISTS sys_procedures AS SELECT object_id, name, schema_id, parent_object_id, type, type_desc, create_date, modify_date, is_ms_shipped FROM sys_objects WHERE type = 'P';
CREATE TEMP VIEW IF NOT EXISTS sys_triggers AS SELECT object_id, name, parent_object_id AS parent_id, type, type_desc, 0 AS is_disabled FROM sys_objects WHERE type = 'TR';
CREATE TEMP VIEW IF NOT EXISTS sys_columns AS SELECT t_objid(t.name) AS object_id, json_extract(c.value, '$.Name') COLLATE TSQLCI AS name, c.key + 1 AS column_id, t_typeinfo(json_extract(c.value, '$.Type'), 'system_type_id') AS system_type_id, t_typeinfo(json_extract(c.value, '$.Type'), 'system_type_id') AS user_type_id, t_typeinfo(json_extract(c.value, '$.Type'), 'max_length') AS max_length, t_typeinfo(json_extract(c.value, '$.Type'), 'precision') AS precision, t_typeinfo(json_extract(c.value, '$.Type'), 'scale') AS scale, json_extract(c.value, '$.Nullable') AS is_nullable, CASE WHEN json_extract(c.value, '$.IdentitySeed') IS NULL THEN 0 ELSE 1 END AS is_identity, CASE WHEN json_extract(c.value, '$.Computed') IS NULL THEN 0 ELSE 1 END AS is_computed, 0 AS default_object_id FROM main.__tsql_tables t, " + cols + @" c;
CREATE TEMP VIEW IF NOT EXISTS sys_all_columns AS SELECT * FROM sys_columns;
CREATE TEMP VIEW IF NOT EXISTS sys_identity_columns AS SELECT * FROM sys_columns WHERE is_identity = 1;
CREATE TEMP VIEW IF NOT EXISTS sys_types AS SELECT t_typeinfo(n.value, 'system_type_id') AS system_type_id, t_typeinfo(n.value, 'system_type_id') AS user_type_id, n.value COLLATE TSQLCI AS name, 4 AS schema_id, t_typeinfo(n.value, 'max_length') AS max_length, t_typeinfo(n.value, 'precision') AS precision, t_typeinfo(n.value, 'scale') AS scale, 0 AS is_user_defined FROM json_each('[""bit"",""tinyint"",""smallint"",""int"",""bigint"",""decimal"",""numeric"",""money"",""smallmoney"",""float"",""real"",""datetime"",""smalldatetime"",""date"",""time"",""datetime2"",""char"",""varchar"",""text"",""nchar"",""nvarchar"",""ntext"",""binary"",""varbinary"",""image"",""uniqueidentifier""]') n;
CREATE TEMP VIEW IF NOT EXISTS sys_indexes AS
  SELECT t_objid(t.name) AS object_id, json_extract(i.value, '$.Name') COLLATE TSQLCI AS name, i.key + 2 AS index_id, 2 AS type, 'NONCLUSTERED' AS type_desc, json_extract(i.value, '$.Unique') AS is_unique, 0 AS is_primary_key, 0 AS is_unique_constraint, 0 AS is_disabled FROM main.__tsql_tables t, json_each(t.def, '$.Indexes') i
  UNION ALL SELECT t_objid(t.name), json_extract(k.value, '$.Name'), 1, 1, 'CLUSTERED', 1, CASE json_extract(k.value, '$.Kind') WHEN 'PK' THEN 1 ELSE 0 END, CASE json_extract(k.value, '$.Kind') WHEN 'UQ' THEN 1 ELSE 0 END, 0 FROM main.__tsql_tables t, json_each(t.def, '$.Constraints') k WHERE json_extract(k.value, '$.Kind') IN ('PK', 'UQ');
CREATE TEMP VIEW IF NOT EXISTS sys_index_columns AS
  SELECT t_objid(t.name) AS object_id, i.key + 2 AS index_id, ic.key + 1 AS index_column_id, (SELECT c.key + 1 FROM " + cols + @" c WHERE json_extract(c.value, '$.Name') = ic.value COLLATE NOCASE) AS column_id, ic.key + 1 AS key_ordinal, 0 AS is_descending_key, 0 AS is_included_column FROM main.__tsql_tables t, json_each(t.def, '$.Indexes') i, json_each(i.value, '$.Columns') ic;
CREATE TEMP VIEW IF NOT EXISTS sys_schemas (schema_id, name, principal_id) AS SELECT schema_id, name COLLATE TSQLCI, principal_id FROM (" + Schemas.FixedSchemasSql() + @" UNION ALL SELECT schema_id, name, principal_id FROM main.__tsql_schemas);
CREATE TEMP VIEW IF NOT EXISTS sys_sysusers AS SELECT 1 AS uid, 'dbo' COLLATE TSQLCI AS name, 0 AS issqlrole, 1 AS hasdbaccess UNION ALL SELECT uid, name, 0, 1 FROM main.__tsql_users;
CREATE TEMP VIEW IF NOT EXISTS sys_database_principals AS SELECT 1 AS principal_id, 'dbo' COLLATE TSQLCI AS name, 'S' AS type, 'SQL_USER' AS type_desc UNION ALL SELECT uid, name, 'S', 'SQL_USER' FROM main.__tsql_users;
CREATE TEMP TABLE IF NOT EXISTS sys_syslogins (name TEXT COLLATE TSQLCI, loginname TEXT COLLATE TSQLCI, dbname TEXT, createdate datetime, updatedate datetime, language TEXT, hasaccess INTEGER, denylogin INTEGER, isntname INTEGER, sysadmin INTEGER);
CREATE TEMP VIEW IF NOT EXISTS syslogins AS SELECT * FROM sys_syslogins;
CREATE TEMP VIEW IF NOT EXISTS sysobjects AS SELECT object_id AS id, name, CASE type WHEN 'PK' THEN 'K' ELSE type END AS xtype, type, parent_object_id AS parent_obj, schema_id AS uid, create_date AS crdate FROM sys_objects;
CREATE TEMP VIEW IF NOT EXISTS syscolumns AS SELECT object_id AS id, name, column_id AS colid, system_type_id AS xtype, max_length AS length, is_nullable AS isnullable FROM sys_columns;
CREATE TEMP VIEW IF NOT EXISTS sysindexes AS SELECT object_id AS id, name, index_id AS indid FROM sys_indexes;
CREATE TEMP VIEW IF NOT EXISTS sysusers AS SELECT * FROM sys_sysusers;
CREATE TEMP VIEW IF NOT EXISTS sysfiles AS SELECT 1 AS fileid, " + Lit(dbName) + @" AS name, " + Lit(dbName + ".mdf") + @" AS filename, 0 AS size, 0 AS maxsize, 0 AS growth, 0 AS status WHERE 0;
CREATE TEMP VIEW IF NOT EXISTS sys_database_files AS SELECT 1 AS file_id, " + Lit(dbName) + @" AS name, 0 AS type, 'ROWS' AS type_desc, " + Lit(dbName + ".mdf") + @" AS physical_name, t_fileproperty(" + Lit(dbName) + @", 'SpaceUsed') AS size, -1 AS max_size, 0 AS growth, 0 AS state
  UNION ALL SELECT 2, " + Lit(dbName + "_log") + @", 1, 'LOG', " + Lit(dbName + "_log.ldf") + @", t_fileproperty(" + Lit(dbName + "_log") + @", 'SpaceUsed'), -1, 0, 0;
CREATE TEMP VIEW IF NOT EXISTS sys_dm_db_index_physical_stats AS SELECT 0 AS database_id, 0 AS object_id, 0 AS index_id, 0 AS partition_number, 'IN_ROW_DATA' AS alloc_unit_type_desc, 0.0 AS avg_fragmentation_in_percent, 0 AS page_count, 0 AS fragment_count WHERE 0;
CREATE TEMP VIEW IF NOT EXISTS sys_sysprocesses AS SELECT json_extract(p.value, '$.spid') AS spid, json_extract(p.value, '$.dbid') AS dbid, json_extract(p.value, '$.status') AS status, json_extract(p.value, '$.open_tran') AS open_tran, 'sa' AS loginame, '' AS hostname, '' AS program_name, 0 AS blocked FROM json_each(t_processes()) p;
CREATE TEMP VIEW IF NOT EXISTS sysprocesses AS SELECT * FROM sys_sysprocesses;
CREATE TEMP VIEW IF NOT EXISTS information_schema_tables AS SELECT " + Lit(dbName) + @" AS TABLE_CATALOG, t_objschema(name) COLLATE TSQLCI AS TABLE_SCHEMA, t_objbase(name) COLLATE TSQLCI AS TABLE_NAME, 'BASE TABLE' AS TABLE_TYPE FROM main.__tsql_tables UNION ALL SELECT " + Lit(dbName) + @", t_objschema(name), t_objbase(name), 'VIEW' FROM main.sqlite_schema WHERE type = 'view';
CREATE TEMP VIEW IF NOT EXISTS information_schema_columns AS SELECT " + Lit(dbName) + @" AS TABLE_CATALOG, t_objschema(t.name) COLLATE TSQLCI AS TABLE_SCHEMA, t_objbase(t.name) COLLATE TSQLCI AS TABLE_NAME, json_extract(c.value, '$.Name') COLLATE TSQLCI AS COLUMN_NAME, c.key + 1 AS ORDINAL_POSITION, json_extract(c.value, '$.Default') AS COLUMN_DEFAULT, CASE json_extract(c.value, '$.Nullable') WHEN 1 THEN 'YES' ELSE 'NO' END AS IS_NULLABLE, t_typeinfo(json_extract(c.value, '$.Type'), 'name') AS DATA_TYPE, t_typeinfo(json_extract(c.value, '$.Type'), 'char_length') AS CHARACTER_MAXIMUM_LENGTH, t_typeinfo(json_extract(c.value, '$.Type'), 'num_precision') AS NUMERIC_PRECISION, t_typeinfo(json_extract(c.value, '$.Type'), 'num_scale') AS NUMERIC_SCALE FROM (SELECT name, def FROM main.__tsql_tables UNION ALL SELECT name, def FROM main.__tsql_views) t, " + cols + @" c;
CREATE TEMP VIEW IF NOT EXISTS information_schema_table_constraints AS SELECT " + Lit(dbName) + @" AS CONSTRAINT_CATALOG, t_objschema(t.name) COLLATE TSQLCI AS CONSTRAINT_SCHEMA, json_extract(k.value, '$.Name') COLLATE TSQLCI AS CONSTRAINT_NAME, " + Lit(dbName) + @" AS TABLE_CATALOG, t_objschema(t.name) COLLATE TSQLCI AS TABLE_SCHEMA, t_objbase(t.name) COLLATE TSQLCI AS TABLE_NAME, CASE json_extract(k.value, '$.Kind') WHEN 'PK' THEN 'PRIMARY KEY' WHEN 'UQ' THEN 'UNIQUE' WHEN 'FK' THEN 'FOREIGN KEY' ELSE 'CHECK' END AS CONSTRAINT_TYPE FROM main.__tsql_tables t, json_each(t.def, '$.Constraints') k;
CREATE TEMP VIEW IF NOT EXISTS information_schema_views AS SELECT " + Lit(dbName) + @" AS TABLE_CATALOG, t_objschema(name) COLLATE TSQLCI AS TABLE_SCHEMA, t_objbase(name) COLLATE TSQLCI AS TABLE_NAME FROM main.sqlite_schema WHERE type = 'view';
CREATE TEMP VIEW IF NOT EXISTS information_schema_routines AS SELECT " + Lit(dbName) + @" AS ROUTINE_CATALOG, t_objschema(name) COLLATE TSQLCI AS ROUTINE_SCHEMA, t_objbase(name) COLLATE TSQLCI AS ROUTINE_NAME, CASE type WHEN 'P' THEN 'PROCEDURE' ELSE 'FUNCTION' END AS ROUTINE_TYPE FROM main.__tsql_modules WHERE type <> 'TR';
CREATE TEMP TABLE IF NOT EXISTS sys_databases (name TEXT COLLATE TSQLCI, database_id INTEGER, create_date TEXT, compatibility_level INTEGER, collation_name TEXT, state INTEGER, state_desc TEXT, recovery_model INTEGER, recovery_model_desc TEXT, is_auto_close_on INTEGER, user_access INTEGER, user_access_desc TEXT);
CREATE TEMP VIEW IF NOT EXISTS sysdatabases AS SELECT name, database_id AS dbid, create_date AS crdate, 'x' AS filename FROM sys_databases;
";
            foreach (var stmt in views.Split(";\n", StringSplitOptions.RemoveEmptyEntries))
                if (stmt.Trim().Length > 0) Exec(c, stmt);
        }

        /// <summary>A stable object_id for a name (SQL Server's are arbitrary positive ints).</summary>
        public static long ObjectId(string name)
        {
            // The id depends only on the upper-cased name, so an object dropped and created again
            // gets the same id, whereas SQL Server assigns a new one. Ids run from 1000 to
            // 1073742823, that is 0x3FFFFFFF + 1000.
            if (name == null) return 0;
            uint h = 2166136261;
            foreach (char ch in name.ToUpperInvariant()) { h ^= ch; h *= 16777619; }
            return (h & 0x3FFFFFFF) + 1000;
        }

        public static object TypeInfo(string decl, string what)
        {
            var t = SqlServerStandIn.SqlType.Parse(decl);
            if (t == null) return null;
            int sysId;
            switch (t.Name)
            {
                case "image": sysId = 34; break; case "text": sysId = 35; break; case "uniqueidentifier": sysId = 36; break;
                case "date": sysId = 40; break; case "time": sysId = 41; break; case "datetime2": sysId = 42; break; case "datetimeoffset": sysId = 43; break;
                case "tinyint": sysId = 48; break; case "smallint": sysId = 52; break; case "int": sysId = 56; break; case "smalldatetime": sysId = 58; break;
                case "real": sysId = 59; break; case "money": sysId = 60; break; case "datetime": sysId = 61; break; case "float": sysId = 62; break;
                case "ntext": sysId = 99; break; case "bit": sysId = 104; break; case "decimal": sysId = 106; break; case "numeric": sysId = 108; break;
                case "smallmoney": sysId = 122; break; case "bigint": sysId = 127; break; case "varbinary": sysId = 165; break; case "varchar": sysId = 167; break;
                case "binary": sysId = 173; break; case "char": sysId = 175; break; case "timestamp": sysId = 189; break; case "nvarchar": sysId = 231; break;
                case "nchar": sysId = 239; break; case "xml": sysId = 241; break; default: sysId = 98; break;
            }
            switch (what)
            {
                case "system_type_id": return (long)sysId;
                case "name": return t.Name;
                case "max_length":
                    switch (t.Name)
                    {
                        case "varchar": case "char": case "varbinary": case "binary": return (long)(t.Length < 0 ? -1 : t.Length);
                        case "nvarchar": case "nchar": return (long)(t.Length < 0 ? -1 : t.Length * 2);
                        case "tinyint": case "bit": return 1L;
                        case "smallint": return 2L;
                        case "int": case "real": case "smallmoney": case "smalldatetime": return 4L;
                        case "bigint": case "float": case "money": case "datetime": case "timestamp": return 8L;
                        case "decimal": case "numeric": return t.Precision <= 9 ? 5L : t.Precision <= 19 ? 9L : t.Precision <= 28 ? 13L : 17L;
                        case "uniqueidentifier": return 16L;
                        case "date": return 3L;
                        // Types without a case above, such as datetime2, time, datetimeoffset and
                        // xml, get 16 here. SQL Server reports 8, 5, 10 and -1 for them at their
                        // default precision, and 16 only for text, ntext and image.
                        default: return 16L;
                    }
                case "precision":
                    switch (t.Name)
                    {
                        case "decimal": case "numeric": return (long)t.Precision;
                        case "int": return 10L; case "bigint": return 19L; case "smallint": return 5L; case "tinyint": return 3L; case "bit": return 1L;
                        case "money": return 19L; case "smallmoney": return 10L; case "float": return 53L; case "real": return 24L;
                        case "datetime": return 23L; case "smalldatetime": return 16L;
                        // date, time, datetime2 and datetimeoffset fall through to 0 here, whereas
                        // SQL Server's sys.types gives them 10, 16, 27 and 34.
                        default: return 0L;
                    }
                case "scale":
                    return (long)(t.Name == "decimal" || t.Name == "numeric" ? t.Scale : t.Name == "money" || t.Name == "smallmoney" ? 4 : t.Name == "datetime" ? 3 : 0);
                case "char_length":
                    return t.IsString || t.IsBinary ? (object)(long)(t.Length < 0 ? -1 : t.Length == 0 ? 2147483647 : t.Length) : null;
                case "num_precision":
                    return t.IsNumeric && t.Name != "bit" ? TypeInfo(decl, "precision") : null;
                case "num_scale":
                    return t.IsNumeric && t.Name != "bit" && t.Name != "float" && t.Name != "real" ? TypeInfo(decl, "scale") : null;
            }
            return null;
        }
    }
}
