// Stand-in for SQL Server: DDL (CREATE/ALTER/DROP TABLE, indexes, views), sp_rename and the system
// procedures the programs call, kept in the catalog and applied to SQLite.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.Json;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    public sealed partial class Session
    {
        static TableDef Clone(TableDef d) { return JsonSerializer.Deserialize<TableDef>(JsonSerializer.Serialize(d)); }

        static string AutoName(string prefix, string table, string col = null)
        {
            table = table.Substring(table.IndexOf('.') + 1);
            return prefix + "__" + (table.Length > 8 ? table.Substring(0, 8) : table) + (col == null ? "" : "__" + (col.Length > 8 ? col.Substring(0, 8) : col)) + "__" + Guid.NewGuid().ToString("N").Substring(0, 16).ToUpperInvariant();
        }

        TableDef RequireTable(string name, int number = 4902)
        {
            var def = TableDef(name);
            if (def == null)
                throw new TsqlException(number, "Cannot find the object \"" + name + "\" because it does not exist or you do not have permissions.");
            return def;
        }

        ColumnDef ColumnFrom(ColumnDefinition cd, TableDef def)
        {
            var col = new ColumnDef { Name = cd.ColumnIdentifier.Value.TrimEnd(' ') };
            // A computed column is always given the type nvarchar(4000) in this stub, whereas SQL
            // Server derives a computed column's type from its expression.
            if (cd.DataType != null) col.Type = Translator.TypeText(cd.DataType);
            else { col.Type = "nvarchar(4000)"; col.Computed = Tsql(cd.ComputedColumnExpression); }
            if (SqlType.Parse(col.Type) == null) throw new TsqlException(2715, "Column, parameter, or variable #" + (def.Columns.Count + 1) + ": Cannot find data type " + col.Type + ".");
            if (cd.IdentityOptions != null)
            {
                col.IdentitySeed = cd.IdentityOptions.IdentitySeed == null ? 1 : Values.ToInt64(Eval(cd.IdentityOptions.IdentitySeed));
                col.IdentityIncr = cd.IdentityOptions.IdentityIncrement == null ? 1 : Values.ToInt64(Eval(cd.IdentityOptions.IdentityIncrement));
                col.Nullable = false;
            }
            if (cd.DefaultConstraint != null)
            {
                col.Default = Tsql(cd.DefaultConstraint.Expression);
                col.DefaultName = cd.DefaultConstraint.ConstraintIdentifier?.Value ?? AutoName("DF", def.Name, col.Name);
            }
            foreach (var c in cd.Constraints)
            {
                switch (c)
                {
                    case NullableConstraintDefinition n: col.Nullable = n.Nullable; break;
                    case UniqueConstraintDefinition u:
                        def.Constraints.Add(new ConstraintDef { Name = u.ConstraintIdentifier?.Value ?? AutoName(u.IsPrimaryKey ? "PK" : "UQ", def.Name), Kind = u.IsPrimaryKey ? "PK" : "UQ", Columns = u.Columns.Count > 0 ? u.Columns.Select(x => x.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList() : new List<string> { col.Name }, IgnoreDupKey = IgnoresDupKey(u.IndexOptions) });
                        if (u.IsPrimaryKey) col.Nullable = false;
                        break;
                    case ForeignKeyConstraintDefinition fk:
                        def.Constraints.Add(new ConstraintDef { Name = fk.ConstraintIdentifier?.Value ?? AutoName("FK", def.Name), Kind = "FK", Columns = { col.Name }, RefTable = Stored(fk.ReferenceTableName), RefColumns = fk.ReferencedTableColumns.Select(x => x.Value).ToList() });
                        break;
                    case CheckConstraintDefinition ck:
                        def.Constraints.Add(new ConstraintDef { Name = ck.ConstraintIdentifier?.Value ?? AutoName("CK", def.Name), Kind = "CK", Check = Tsql(ck.CheckCondition) });
                        break;
                    case DefaultConstraintDefinition dc:
                        col.Default = Tsql(dc.Expression);
                        col.DefaultName = dc.ConstraintIdentifier?.Value ?? AutoName("DF", def.Name, col.Name);
                        break;
                }
            }
            return col;
        }

        void AddConstraint(TableDef def, ConstraintDefinition c)
        {
            string name = c.ConstraintIdentifier?.Value;
            if (name != null && AllConstraintNames().Contains(name))
                throw new TsqlException(2714, "There is already an object named '" + name + "' in the database.");
            switch (c)
            {
                case UniqueConstraintDefinition u:
                {
                    var cols = u.Columns.Select(x => x.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList();
                    foreach (var cn in cols)
                    {
                        var cd = def.Column(cn) ?? throw new TsqlException(1911, "Column name '" + cn + "' does not exist in the target table or view.");
                        if (u.IsPrimaryKey)
                        {
                            // This stub rejects a primary key on a nullable column only when the
                            // table already holds a NULL in it, and otherwise silently makes the
                            // column NOT NULL. SQL Server raises error 8111 when ALTER TABLE adds
                            // a primary key on a column that is still declared nullable, whether
                            // or not any NULLs are stored.
                            if (cd.Nullable && def.Columns.Count > 0 && ExistingNulls(def, cn)) throw new TsqlException(8111, "Cannot define PRIMARY KEY constraint on nullable column in table '" + def.Name + "'.");
                            cd.Nullable = false;
                        }
                    }
                    if (u.IsPrimaryKey && def.Constraints.Any(x => x.Kind == "PK"))
                        throw new TsqlException(1779, "Table '" + def.Name + "' already has a primary key defined on it.");
                    def.Constraints.Add(new ConstraintDef { Name = name ?? AutoName(u.IsPrimaryKey ? "PK" : "UQ", def.Name), Kind = u.IsPrimaryKey ? "PK" : "UQ", Columns = cols, IgnoreDupKey = IgnoresDupKey(u.IndexOptions) });
                    break;
                }
                case ForeignKeyConstraintDefinition fk:
                    def.Constraints.Add(new ConstraintDef { Name = name ?? AutoName("FK", def.Name), Kind = "FK", Columns = fk.Columns.Select(x => x.Value).ToList(), RefTable = Stored(fk.ReferenceTableName), RefColumns = fk.ReferencedTableColumns.Select(x => x.Value).ToList() });
                    break;
                case CheckConstraintDefinition ck:
                    def.Constraints.Add(new ConstraintDef { Name = name ?? AutoName("CK", def.Name), Kind = "CK", Check = Tsql(ck.CheckCondition) });
                    break;
                case DefaultConstraintDefinition dc:
                {
                    string cn = dc.Column?.Value;
                    var cd = cn == null ? null : def.Column(cn);
                    if (cd == null) throw new TsqlException(1752, "Column '" + cn + "' in table '" + def.Name + "' is invalid for creating a default constraint.");
                    if (cd.Default != null) throw new TsqlException(1781, "Column already has a DEFAULT bound to it.");
                    cd.Default = Tsql(dc.Expression);
                    cd.DefaultName = name ?? AutoName("DF", def.Name, cd.Name);
                    break;
                }
            }
        }

        bool ExistingNulls(TableDef def, string col)
        {
            if (!Catalog.ObjectExists(Conn(), def.Name)) return false;
            return Catalog.Scalar(Conn(), "SELECT 1 FROM " + Catalog.Q(def.Name) + " WHERE " + Catalog.Q(col) + " IS NULL LIMIT 1") != null;
        }

        HashSet<string> AllConstraintNames()
        {
            var set = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (var t in Catalog.All(Conn()))
            {
                foreach (var k in t.Constraints) set.Add(k.Name);
                foreach (var c in t.Columns) if (c.DefaultName != null) set.Add(c.DefaultName);
            }
            return set;
        }

        void CreateTable(CreateTableStatement ct)
        {
            string name = Stored(ct.SchemaObjectName);
            if (Catalog.ObjectExists(Conn(), name)) throw new TsqlException(2714, "There is already an object named '" + name + "' in the database.");
            var def = new TableDef { Name = name };
            foreach (var cd in ct.Definition.ColumnDefinitions)
            {
                if (def.Column(cd.ColumnIdentifier.Value) != null)
                    throw new TsqlException(2705, "Column names in each table must be unique. Column name '" + cd.ColumnIdentifier.Value + "' in table '" + name + "' is specified more than once.");
                def.Columns.Add(ColumnFrom(cd, def));
            }
            foreach (var c in ct.Definition.TableConstraints) AddConstraint(def, c);
            foreach (var ix in ct.Definition.Indexes)
                def.Indexes.Add(new IndexDef { Name = ix.Name.Value, Unique = ix.Unique, Columns = ix.Columns.Select(x => x.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList(), IgnoreDupKey = IgnoresDupKey(ix.IndexOptions) });
            if (def.Columns.Count(c => c.IdentitySeed != null) > 1)
                throw new TsqlException(2744, "Multiple identity columns specified for table '" + name + "'. Only one identity column per table is allowed.");
            Catalog.Create(Conn(), def, TranslateExpr);
            if (name.StartsWith("#")) tempTables.Add((Database, name));
            Log.Write(spid, "created table " + name);
        }

        Dictionary<string, string> KeepAll(TableDef def)
        {
            var d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (var c in def.Columns) d[c.Name] = Catalog.Q(c.Name);
            return d;
        }

        bool HasRows(string table) { return Catalog.Scalar(Conn(), "SELECT 1 FROM " + Catalog.Q(table) + " LIMIT 1") != null; }

        void AlterAdd(AlterTableAddTableElementStatement at)
        {
            string name = Stored(at.SchemaObjectName);
            var old = RequireTable(name);
            var def = Clone(old);
            var copy = KeepAll(old);
            foreach (var cd in at.Definition.ColumnDefinitions)
            {
                if (def.Column(cd.ColumnIdentifier.Value) != null)
                    throw new TsqlException(2705, "Column names in each table must be unique. Column name '" + cd.ColumnIdentifier.Value + "' in table '" + name + "' is specified more than once.");
                var col = ColumnFrom(cd, def);
                if (col.IdentitySeed != null && def.Identity != null)
                    throw new TsqlException(2744, "Multiple identity columns specified for table '" + name + "'. Only one identity column per table is allowed.");
                if (!col.Nullable && col.Default == null && col.IdentitySeed == null && HasRows(name))
                    throw new TsqlException(4901, "ALTER TABLE only allows columns to be added that can contain nulls, or have a DEFAULT definition specified, or the column being added is an identity or timestamp column, or alternatively if none of the previous conditions are satisfied the table must be empty to allow addition of this column. Column '" + col.Name + "' cannot be added to non-empty table '" + name + "' because it does not satisfy these conditions.");
                def.Columns.Add(col);
                if (col.Nullable && col.Default != null && !cd.DefaultConstraint.WithValues) copy[col.Name] = "NULL";
            }
            foreach (var c in at.Definition.TableConstraints) AddConstraint(def, c);
            foreach (var ix in at.Definition.Indexes)
                def.Indexes.Add(new IndexDef { Name = ix.Name.Value, Unique = ix.Unique, Columns = ix.Columns.Select(x => x.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList(), IgnoreDupKey = IgnoresDupKey(ix.IndexOptions) });
            Catalog.Rebuild(Conn(), old, def, copy, TranslateExpr);
        }

        void AlterColumn(AlterTableAlterColumnStatement ac)
        {
            string name = Stored(ac.SchemaObjectName);
            var old = RequireTable(name);
            var def = Clone(old);
            string cn = ac.ColumnIdentifier.Value;
            var col = def.Column(cn) ?? throw new TsqlException(4924, "ALTER TABLE ALTER COLUMN failed because column '" + cn + "' does not exist in table '" + name + "'.");
            var copy = KeepAll(old);
            if (ac.DataType != null)
            {
                string t = Translator.TypeText(ac.DataType);
                if (SqlType.Parse(t) == null) throw new TsqlException(2715, "Cannot find data type " + t + ".");
                var nt = SqlType.Parse(t);
                if (!nt.IsString) copy[col.Name] = "t_convert(" + Catalog.Lit(t) + ", " + Catalog.Q(col.Name) + ", NULL, " + Catalog.Lit(col.Type) + ", 0)";
                else if (nt.Length > 0)
                {
                    var tooLong = Catalog.Scalar(Conn(), "SELECT 1 FROM " + Catalog.Q(name) + " WHERE length(" + Catalog.Q(col.Name) + ") > " + nt.Length + " LIMIT 1");
                    if (tooLong != null) throw new TsqlException(8152, "String or binary data would be truncated.");
                }
                col.Type = t;
                if (ac.AlterTableAlterColumnOption == AlterTableAlterColumnOption.NoOptionDefined) col.Nullable = true;
            }
            if (ac.AlterTableAlterColumnOption == AlterTableAlterColumnOption.Null) col.Nullable = true;
            else if (ac.AlterTableAlterColumnOption == AlterTableAlterColumnOption.NotNull) col.Nullable = false;
            if (!col.Nullable && ExistingNulls(old, col.Name))
                throw new TsqlException(515, "Cannot insert the value NULL into column '" + col.Name + "', table '" + Database + "." + Schemas.Display(name) + "'; column does not allow nulls. UPDATE fails.");
            if (def.Indexes.Any(i => i.Columns.Contains(col.Name, StringComparer.OrdinalIgnoreCase)) && ac.DataType != null && old.Column(cn).Type != col.Type)
            {
                var ix = def.Indexes.First(i => i.Columns.Contains(col.Name, StringComparer.OrdinalIgnoreCase));
                throw new TsqlException(5074, "The index '" + ix.Name + "' is dependent on column '" + col.Name + "'.");
            }
            Catalog.Rebuild(Conn(), old, def, copy, TranslateExpr);
        }

        void AlterDrop(AlterTableDropTableElementStatement ad)
        {
            string name = Stored(ad.SchemaObjectName);
            var old = RequireTable(name);
            var def = Clone(old);
            var copy = KeepAll(old);
            foreach (var el in ad.AlterTableDropTableElements)
            {
                string n = el.Name.Value;
                if (el.TableElementType == TableElementType.Column)
                {
                    var col = def.Column(n);
                    if (col == null)
                    {
                        if (el.IsIfExists) continue;
                        throw new TsqlException(4924, "ALTER TABLE DROP COLUMN failed because column '" + n + "' does not exist in table '" + name + "'.");
                    }
                    if (col.DefaultName != null) throw new TsqlException(5074, "The object '" + col.DefaultName + "' is dependent on column '" + col.Name + "'.");
                    var k = def.Constraints.FirstOrDefault(x => x.Columns.Contains(col.Name, StringComparer.OrdinalIgnoreCase));
                    if (k != null) throw new TsqlException(5074, "The object '" + k.Name + "' is dependent on column '" + col.Name + "'.");
                    var ix = def.Indexes.FirstOrDefault(x => x.Columns.Contains(col.Name, StringComparer.OrdinalIgnoreCase));
                    if (ix != null) throw new TsqlException(5074, "The index '" + ix.Name + "' is dependent on column '" + col.Name + "'.");
                    def.Columns.Remove(col);
                    copy.Remove(col.Name);
                }
                else if (el.TableElementType == TableElementType.Index)
                {
                    var ix = def.Indexes.FirstOrDefault(x => x.Name.Equals(n, StringComparison.OrdinalIgnoreCase));
                    if (ix == null) { if (el.IsIfExists) continue; throw new TsqlException(3701, "Cannot drop the index '" + name + "." + n + "', because it does not exist or you do not have permission."); }
                    def.Indexes.Remove(ix);
                }
                else
                {
                    var k = def.Constraints.FirstOrDefault(x => x.Name.Equals(n, StringComparison.OrdinalIgnoreCase));
                    var dcol = def.Columns.FirstOrDefault(x => n.Equals(x.DefaultName, StringComparison.OrdinalIgnoreCase));
                    if (k != null) def.Constraints.Remove(k);
                    else if (dcol != null) { dcol.Default = null; dcol.DefaultName = null; }
                    else
                    {
                        if (el.IsIfExists) continue;
                        throw new TsqlException(3728, "'" + n + "' is not a constraint.");
                    }
                }
            }
            Catalog.Rebuild(Conn(), old, def, copy, TranslateExpr);
        }

        void DropTable(DropTableStatement dt)
        {
            foreach (var o in dt.Objects)
            {
                string n = Stored(o);
                if (TableDef(n) == null)
                {
                    if (n.StartsWith("#") && Catalog.Scalar(Conn(), "SELECT 1 FROM sqlite_temp_master WHERE name = " + Catalog.Lit(n)) != null) { Catalog.Exec(Conn(), "DROP TABLE temp." + Catalog.Q(n)); continue; }
                    if (dt.IsIfExists) continue;
                    throw new TsqlException(3701, "Cannot drop the table '" + n + "', because it does not exist or you do not have permission.");
                }
                Catalog.Drop(Conn(), TableDef(n).Name);
                defCache.Remove(n);
            }
        }

        void CreateIndex(CreateIndexStatement ci)
        {
            string table = Stored(ci.OnName);
            var def = RequireTable(table, 1088);
            string n = ci.Name.Value;
            var existing = def.Indexes.FirstOrDefault(x => x.Name.Equals(n, StringComparison.OrdinalIgnoreCase));
            bool dropExisting = ci.IndexOptions.OfType<IndexStateOption>().Any(o => o.OptionKind == IndexOptionKind.DropExisting && o.OptionState == OptionState.On);
            // With DROP_EXISTING = ON and no index of that name, this stub just creates the index.
            // SQL Server instead fails with error 7999 because there is no index to drop.
            if (existing != null)
            {
                if (!dropExisting) throw new TsqlException(1913, "The operation failed because an index or statistics with name '" + n + "' already exists on table '" + Schemas.Display(def.Name) + "'.");
                Catalog.Exec(Conn(), "DROP INDEX " + Catalog.Q(def.Name + "__" + existing.Name));
                def.Indexes.Remove(existing);
            }
            var ix = new IndexDef { Name = n, Unique = ci.Unique, Columns = ci.Columns.Select(x => x.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList(), IgnoreDupKey = IgnoresDupKey(ci.IndexOptions) };
            foreach (var c in ix.Columns)
                if (def.Column(c) == null) throw new TsqlException(1911, "Column name '" + c + "' does not exist in the target table or view.");
            try
            {
                Catalog.CreateIndex(Conn(), def, ix);
            }
            catch (SqliteException e) when (e.Message.Contains("UNIQUE"))
            {
                throw new TsqlException(1505, "The CREATE UNIQUE INDEX statement terminated because a duplicate key was found for the object name '" + Schemas.Display(def.Name) + "' and the index name '" + n + "'.");
            }
            def.Indexes.Add(ix);
            Catalog.SaveDef(Conn(), def);
        }

        static bool IgnoresDupKey(IList<IndexOption> options)
        {
            return options.OfType<IgnoreDupKeyIndexOption>().Any(o => o.OptionState == OptionState.On);
        }

        /// <summary>ALTER TABLE ... REBUILD WITH (IGNORE_DUP_KEY = ON | OFF) sets the option of the table's clustered key
        /// (its primary key here); the rest of a rebuild changes nothing.</summary>
        void AlterRebuild(AlterTableRebuildStatement rb)
        {
            var option = rb.IndexOptions.OfType<IgnoreDupKeyIndexOption>().LastOrDefault();
            var def = RequireTable(Stored(rb.SchemaObjectName));
            var pk = def.Constraints.FirstOrDefault(k => k.Kind == "PK");
            if (option == null || pk == null) return;
            pk.IgnoreDupKey = option.OptionState == OptionState.On;
            Catalog.SaveDef(Conn(), def);
        }

        void DropIndex(DropIndexStatement di)
        {
            foreach (var clause in di.DropIndexClauses)
            {
                string table, index;
                if (clause is DropIndexClause d) { index = d.Index.Value; table = Stored(d.Object); }
                else if (clause is BackwardsCompatibleDropIndexClause b)
                {
                    var ids = b.Index.Identifiers;
                    index = ids.Last().Value; table = ids.Count > 1 ? Stored(ids.Count > 2 ? ids[ids.Count - 3].Value : null, ids[ids.Count - 2].Value) : "";
                }
                else continue;
                var def = TableDef(table);
                var ix = def?.Indexes.FirstOrDefault(x => x.Name.Equals(index, StringComparison.OrdinalIgnoreCase));
                if (ix == null)
                {
                    if (di.IsIfExists) continue;
                    throw new TsqlException(3701, "Cannot drop the index '" + table + "." + index + "', because it does not exist or you do not have permission.");
                }
                Catalog.Exec(Conn(), "DROP INDEX " + Catalog.Q(def.Name + "__" + ix.Name));
                def.Indexes.Remove(ix);
                Catalog.SaveDef(Conn(), def);
            }
        }

        void CreateView(SchemaObjectName name, IList<Identifier> columns, SelectStatement select, bool replace)
        {
            string n = Stored(name);
            bool exists = Catalog.Scalar(Conn(), "SELECT 1 FROM sqlite_schema WHERE type = 'view' AND name = " + Catalog.Lit(n) + " COLLATE NOCASE") != null;
            if (exists && !replace) throw new TsqlException(2714, "There is already an object named '" + n + "' in the database.");
            if (!exists && Catalog.ObjectExists(Conn(), n)) throw new TsqlException(2714, "There is already an object named '" + n + "' in the database.");
            var p = new Translator(this).Prepare(select, select.QueryExpression);
            if (exists) Catalog.Exec(Conn(), "DROP VIEW " + Catalog.Q(n));
            string cols = columns != null && columns.Count > 0 ? " (" + string.Join(", ", columns.Select(c => Catalog.Q(c.Value))) + ")" : "";
            Catalog.Exec(Conn(), "CREATE VIEW " + Catalog.Q(n) + cols + " AS " + p.Sql);
            var view = new TableDef { Name = n };
            for (int i = 0; !p.HasStar && p.ColumnTypes != null && i < p.ColumnTypes.Count; i++)
            {
                string c = columns != null && i < columns.Count ? columns[i].Value : p.ColumnNames[i];
                if (p.ColumnTypes[i] != null && c.Length > 0) view.Columns.Add(new ColumnDef { Name = c, Type = p.ColumnTypes[i].ToString() });
            }
            Catalog.SaveDef(Conn(), view, "__tsql_views");
        }

        void StoreModule(TSqlStatement body)
        {
            string name, type;
            switch (body)
            {
                case ProcedureStatementBody p: name = Stored(p.ProcedureReference.Name); type = "P"; break;
                case FunctionStatementBody f: name = Stored(f.Name); type = "FN"; break;
                case TriggerStatementBody t: name = Stored(t.Name); type = "TR"; break;
                default: throw new TsqlException(40000, "The SQL Server stand-in does not run " + body.GetType().Name + ".");
            }
            bool create = body is CreateProcedureStatement || body is CreateFunctionStatement || body is CreateTriggerStatement;
            bool exists = Catalog.Scalar(Conn(), "SELECT 1 FROM __tsql_modules WHERE name = " + Catalog.Lit(name)) != null;
            if (create && exists) throw new TsqlException(2714, "There is already an object named '" + name + "' in the database.");
            if (!create && !exists && !(body is CreateOrAlterProcedureStatement || body is CreateOrAlterFunctionStatement || body is CreateOrAlterTriggerStatement))
                throw new TsqlException(208, "Invalid object name '" + name + "'.");
            using (var cmd = Conn().CreateCommand())
            {
                cmd.CommandText = "INSERT OR REPLACE INTO __tsql_modules (name, type, definition) VALUES ($n, $t, $d)";
                cmd.Parameters.AddWithValue("$n", name);
                cmd.Parameters.AddWithValue("$t", type);
                cmd.Parameters.AddWithValue("$d", Tsql(body));
                cmd.ExecuteNonQuery();
            }
            Log.Write(spid, "stored (not run by the stand-in): " + type + " " + name);
        }

        void DropModules(IList<SchemaObjectName> objects, bool ifExists)
        {
            foreach (var o in objects)
            {
                string n = Stored(o);
                // The lookup matches on the module name only, not its kind, so the stub's DROP
                // PROCEDURE also removes a stored function or trigger of that name. The error text
                // always says "procedure", whereas SQL Server names the kind of object being
                // dropped.
                if (Catalog.Scalar(Conn(), "SELECT 1 FROM __tsql_modules WHERE name = " + Catalog.Lit(n)) == null)
                {
                    if (ifExists) continue;
                    throw new TsqlException(3701, "Cannot drop the procedure '" + n + "', because it does not exist or you do not have permission.");
                }
                Catalog.Exec(Conn(), "DELETE FROM __tsql_modules WHERE name = " + Catalog.Lit(n));
            }
        }

        void DbccCheckIdent(DbccStatement dbcc, IOutput output)
        {
            var lits = dbcc.Literals;
            string table = lits.Count > 0 ? Values.ToStringValue(Eval(lits[0].Value)) : null;
            if (table == null) return;
            var def = RequireTable(StoredWritten(table), 2501);
            // Without a third literal the stub leaves the identity counter unchanged. SQL Server's
            // default RESEED behaviour raises the current identity value to the column's maximum
            // when it is lower.
            if (lits.Count > 2)
            {
                long seed = Values.ToInt64(Eval(lits[2].Value));
                Catalog.Exec(Conn(), "UPDATE __tsql_ident SET last = " + seed + " WHERE tbl = " + Catalog.Lit(def.Name));
            }
            // SQL Server also reports the current identity and current column values in this
            // message; the stub prints only the fixed text.
            output.Info("Checking identity information. DBCC execution completed. If DBCC printed error messages, contact your system administrator.", 2559);
        }

        // ---------- procedures ----------

        void Exec(ExecuteStatement ex, IOutput output)
        {
            var entity = ex.ExecuteSpecification.ExecutableEntity;
            if (entity is ExecutableStringList sl)
            {
                string text = string.Concat(sl.Strings.Select(x => Values.ToStringValue(Eval(x)) ?? ""));
                var saved = variables;
                try { ExecuteBatch(text, null, output); }
                finally { variables = saved; }
                return;
            }
            if (entity is ExecutableProcedureReference pr)
            {
                string name = Stored(pr.ProcedureReference?.ProcedureReference?.Name)
                              ?? Values.ToStringValue(Eval(pr.ProcedureReference?.ProcedureVariable));
                var args = pr.Parameters.Select(p => (p.Variable?.Name, Eval(p.ParameterValue))).ToList();
                returnStatus = 0;
                RunProcedure(name, args, output);
                // EXEC @status = procedure
                if (ex.ExecuteSpecification.Variable is VariableReference rv)
                {
                    if (!variables.TryGetValue(rv.Name, out var v)) throw new TsqlException(137, "Must declare the scalar variable \"" + rv.Name + "\".", 15, true);
                    v.Value = Coerce((long)returnStatus, v.Type);
                }
                return;
            }
            throw new TsqlException(40000, "The SQL Server stand-in does not run this EXECUTE form.");
        }

        void RunProcedure(string name, List<(string name, object value)> args, IOutput output)
        {
            object Arg(int i, string pname)
            {
                var named = args.FirstOrDefault(a => a.name != null && a.name.Equals(pname, StringComparison.OrdinalIgnoreCase));
                if (named.name != null) return named.value;
                return i < args.Count && args[i].name == null ? args[i].value : null;
            }
            switch (name.ToLowerInvariant())
            {
                case "sp_rename":
                    Rename(Values.ToStringValue(Arg(0, "@objname")), Values.ToStringValue(Arg(1, "@newname")), Values.ToStringValue(Arg(2, "@objtype")), output);
                    return;
                case "sp_executesql":
                {
                    string text = Values.ToStringValue(Arg(0, "@stmt")) ?? Values.ToStringValue(Arg(0, "@statement")) ?? "";
                    var preset = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
                    var decls = ParseParamDecls(Values.ToStringValue(Arg(1, "@params")));
                    for (int i = 0; i < decls.Count; i++)
                    {
                        var named = args.FirstOrDefault(a => a.name != null && a.name.Equals(decls[i].Item1, StringComparison.OrdinalIgnoreCase));
                        object v = named.name != null ? named.value : (i + 2 < args.Count ? args[i + 2].value : DBNull.Value);
                        preset[decls[i].Item1] = new Variable { Type = decls[i].Item2, Value = v ?? DBNull.Value };
                    }
                    var saved = variables;
                    try { ExecuteBatch(text, preset, output); }
                    finally { variables = saved; }
                    return;
                }
                case "sp_updatestats": case "sp_procoption": case "sp_configure": case "sp_addextendedproperty": case "sp_updateextendedproperty":
                case "sp_dropextendedproperty": case "sp_dboption": case "sp_msforeachtable": case "sp_msforeachdb": case "sp_recompile":
                case "sp_refreshview": case "sp_changedbowner": case "sp_addlogin": case "sp_adduser": case "sp_grantdbaccess": case "sp_addrolemember":
                case "sp_addsrvrolemember": case "sp_droplogin": case "sp_dropuser": case "sp_defaultdb": case "sp_password": case "sp_setapprole":
                case "sp_reset_connection": case "sp_flush_log": case "sp_detach_db":
                    // Each of these system procedures is only logged and otherwise ignored, so
                    // nothing is configured, no statistics or views are refreshed, no logins,
                    // users or properties change, and sp_msforeachtable and sp_msforeachdb run
                    // nothing. In SQL Server each of them performs its action.
                    Log.Write(spid, "no-op: " + name);
                    return;
                case "sp_getapplock": case "sp_releaseapplock":
                    returnStatus = AppLock(name.ToLowerInvariant(), Arg);
                    return;
                case "sp_helptext":
                {
                    var def = Catalog.Scalar(Conn(), "SELECT definition FROM __tsql_modules WHERE name = " + Catalog.Lit(Values.ToStringValue(Arg(0, "@objname"))));
                    if (def == null) throw new TsqlException(15009, "The object '" + Values.ToStringValue(Arg(0, "@objname")) + "' does not exist in database '" + Database + "' or is invalid for this operation.");
                    // Each stored line becomes one row, with no splitting of long lines. SQL
                    // Server's sp_helptext breaks text longer than 255 characters over several
                    // rows.
                    var rows = ((string)def).Split('\n').Select(l => new object[] { l + "\n" }).ToList();
                    output.ResultSet(new List<ResultColumn> { new ResultColumn("Text", SqlType.NVarChar(255)) }, rows);
                    output.Done(rows.Count, !noCount);
                    return;
                }
            }
            // A procedure created through CREATE PROCEDURE is kept here, but calling it fails with
            // error 40000, whereas SQL Server runs the stored body.
            if (Catalog.Scalar(Conn(), "SELECT 1 FROM __tsql_modules WHERE name = " + Catalog.Lit(name)) != null)
                throw new TsqlException(40000, "The SQL Server stand-in keeps the procedure '" + name + "' but does not run procedure bodies.");
            throw new TsqlException(2812, "Could not find stored procedure '" + name + "'.");
        }

        void Rename(string objName, string newName, string objType, IOutput output)
        {
            if (objName == null || newName == null) throw new TsqlException(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (" + objType + ") is wrong.");
            var parts = objName.Split('.').Select(p => p.Trim().Trim('[', ']')).ToList();
            string type = (objType ?? "").Trim().ToUpperInvariant();
            if (type == "COLUMN")
            {
                if (parts.Count < 2) throw new TsqlException(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (COLUMN) is wrong.");
                string table = Stored(parts.Count > 2 ? parts[parts.Count - 3] : null, parts[parts.Count - 2]), col = parts[parts.Count - 1];
                var old = TableDef(table);
                var cd = old?.Column(col);
                if (cd == null) throw new TsqlException(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (COLUMN) is wrong.");
                if (old.Column(newName) != null && !newName.Equals(col, StringComparison.OrdinalIgnoreCase))
                    throw new TsqlException(15335, "Error: The new name '" + newName + "' is already in use as a COLUMN name and would cause a duplicate that is not permitted.");
                var def = Clone(old);
                var copy = KeepAll(old);
                copy.Remove(cd.Name);
                def.Column(col).Name = newName;
                copy[newName] = Catalog.Q(cd.Name);
                foreach (var k in def.Constraints) k.Columns = k.Columns.Select(c => c.Equals(col, StringComparison.OrdinalIgnoreCase) ? newName : c).ToList();
                foreach (var ix in def.Indexes) ix.Columns = ix.Columns.Select(c => c.Equals(col, StringComparison.OrdinalIgnoreCase) ? newName : c).ToList();
                Catalog.Rebuild(Conn(), old, def, copy, TranslateExpr);
            }
            else if (type == "INDEX")
            {
                string table = parts.Count >= 2 ? Stored(parts.Count > 2 ? parts[parts.Count - 3] : null, parts[parts.Count - 2]) : "", index = parts.Last();
                var def = TableDef(table);
                var ix = def?.Indexes.FirstOrDefault(x => x.Name.Equals(index, StringComparison.OrdinalIgnoreCase));
                if (ix == null) throw new TsqlException(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (INDEX) is wrong.");
                Catalog.Exec(Conn(), "DROP INDEX " + Catalog.Q(def.Name + "__" + ix.Name));
                ix.Name = newName;
                Catalog.CreateIndex(Conn(), def, ix);
                Catalog.SaveDef(Conn(), def);
            }
            else
            {
                string n = StoredWritten(objName);
                var old = TableDef(n);
                if (old != null)
                {
                    newName = Stored(parts.Count > 1 ? parts[parts.Count - 2] : null, newName);
                    if (Catalog.ObjectExists(Conn(), newName)) throw new TsqlException(15335, "Error: The new name '" + newName + "' is already in use as a object name and would cause a duplicate that is not permitted.");
                    var def = Clone(old);
                    def.Name = newName;
                    Catalog.Rebuild(Conn(), old, def, KeepAll(old), TranslateExpr);
                }
                else
                {
                    n = parts.Last();
                    var owner = Catalog.All(Conn()).FirstOrDefault(t => t.Constraints.Any(k => k.Name.Equals(n, StringComparison.OrdinalIgnoreCase)) || t.Columns.Any(c => n.Equals(c.DefaultName, StringComparison.OrdinalIgnoreCase)));
                    if (owner == null) throw new TsqlException(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (" + (objType ?? "") + ") is wrong.");
                    foreach (var k in owner.Constraints.Where(k => k.Name.Equals(n, StringComparison.OrdinalIgnoreCase))) k.Name = newName;
                    foreach (var c in owner.Columns.Where(c => n.Equals(c.DefaultName, StringComparison.OrdinalIgnoreCase))) c.DefaultName = newName;
                    Catalog.SaveDef(Conn(), owner);
                }
            }
            defCache.Clear();
            output.Info("Caution: Changing any part of an object name could break scripts and stored procedures.", 15477);
        }
    }
}
