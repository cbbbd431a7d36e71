// Stand-in for SQL Server: MERGE. The source's rows are read first into a temporary table of the connection, each
// marked with whether a target row matches it; then the matched target rows are updated or deleted and the unmatched
// source rows inserted, all or nothing, as SQL Server's one statement does.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    public sealed partial class Session
    {
        /// <summary>Hands on what a statement run as part of another says, but its DONE, whose counts it adds up.</summary>
        sealed class Counted : IOutput
        {
            readonly IOutput o;
            public long Count;
            public Counted(IOutput o) { this.o = o; }
            public void ResultSet(List<ResultColumn> columns, List<object[]> rows) { o.ResultSet(columns, rows); }
            public void Done(long count, bool hasCount, ushort curCmd = 0xC1) { Count += count; }
            public void Error(TsqlException error) { o.Error(error); }
            public void Info(string text, int number = 0) { o.Info(text, number); }
            public void EnvDatabase(string newDb, string oldDb) { o.EnvDatabase(newDb, oldDb); }
            public void EnvTransaction(byte type, byte[] newValue, byte[] oldValue) { o.EnvTransaction(type, newValue, oldValue); }
        }

        static TSqlStatement ParseStatement(string text)
        {
            var script = new TSql160Parser(true).Parse(new StringReader(text), out IList<ParseError> errors) as TSqlScript;
            if (errors.Count > 0) throw new TsqlException(102, "Incorrect syntax: " + errors[0].Message, 15, true);
            return script.Batches[0].Statements[0];
        }

        /// <summary>Runs a statement made of several as one: in the session's transaction, under a savepoint, else in a
        /// transaction of its own that takes the database's write lock first (a later upgrade could find the database
        /// changed by another session).</summary>
        void AsOne(Action run)
        {
            var c = Conn();
            bool own = tranCount == 0;
            Catalog.Exec(c, own ? "BEGIN IMMEDIATE" : "SAVEPOINT __statement");
            try
            {
                run();
                Catalog.Exec(c, own ? "COMMIT" : "RELEASE __statement");
            }
            catch
            {
                try { Catalog.Exec(c, own ? "ROLLBACK" : "ROLLBACK TO __statement"); if (!own) Catalog.Exec(c, "RELEASE __statement"); }
                catch (SqliteException) { }
                throw;
            }
        }

        void Merge(MergeStatement m, IOutput output)
        {
            var spec = m.MergeSpecification;
            // SQL Server's MERGE also accepts TOP, an OUTPUT clause, WHEN NOT MATCHED BY SOURCE
            // and INSERT DEFAULT VALUES. This stub raises error 40000 for each of them, and for a
            // target that is not a named table.
            if (!(spec.Target is NamedTableReference target) || spec.OutputClause != null || spec.OutputIntoClause != null || spec.TopRowFilter != null ||
                spec.ActionClauses.Any(a => a.Condition == MergeCondition.NotMatchedBySource || (a.Action is InsertMergeAction ia && ia.Source == null)))
                throw new TsqlException(40000, "The SQL Server stand-in runs MERGE into a table, without TOP, OUTPUT, WHEN NOT MATCHED BY SOURCE or DEFAULT VALUES.");
            var source = spec.TableReference as TableReferenceWithAlias;
            string table = Tsql(target.SchemaObject);
            string t = "[" + (spec.TableAlias?.Value ?? target.Alias?.Value ?? Translator.BaseName(target.SchemaObject)) + "]";
            string s = "[" + (source?.Alias?.Value ?? (source as NamedTableReference)?.SchemaObject.BaseIdentifier.Value ?? "Source") + "]";
            string on = "(" + Tsql(spec.SearchCondition) + ")";

            var counted = new Counted(output);
            AsOne(() =>
            {
                // the source's rows, each marked with whether a target row matches it
                var sel = new SelectStatement { QueryExpression = new QuerySpecification() };
                ((QuerySpecification)sel.QueryExpression).SelectElements.Add(new SelectStarExpression());
                ((QuerySpecification)sel.QueryExpression).FromClause = new FromClause();
                ((QuerySpecification)sel.QueryExpression).FromClause.TableReferences.Add(spec.TableReference);
                var (cols, rows) = Query(new Translator(this).Prepare(sel, sel.QueryExpression));
                var c = Conn();
                Catalog.Exec(c, "DROP TABLE IF EXISTS temp.__merge_source");
                Catalog.Exec(c, "CREATE TEMP TABLE __merge_source (" + string.Join(", ", cols.Select(x => Catalog.Q(x.Name) + " COLLATE TSQLCI")) + ", __matched INTEGER NOT NULL DEFAULT 0)");
                foreach (var row in rows)
                    using (var cmd = c.CreateCommand())
                    {
                        cmd.CommandText = "INSERT INTO temp.__merge_source VALUES (" + string.Join(", ", cols.Select((x, i) => "$p" + i)) + ", 0)";
                        for (int i = 0; i < cols.Count; i++) cmd.Parameters.AddWithValue("$p" + i, row[i] ?? DBNull.Value);
                        cmd.ExecuteNonQuery();
                    }
                Update((UpdateStatement)ParseStatement("UPDATE " + s + " SET [__matched] = 1 FROM [__merge_source] AS " + s + " WHERE EXISTS (SELECT 1 FROM " + table + " AS " + t + " WHERE " + on + ")"), new Counted(output));

                // each row takes the first clause of its kind whose condition it meets
                var earlier = new Dictionary<bool, List<string>> { [true] = new List<string>(), [false] = new List<string>() };
                foreach (var clause in spec.ActionClauses)
                {
                    bool matched = clause.Condition == MergeCondition.Matched;
                    string cond = clause.SearchCondition == null ? null : "(" + Tsql(clause.SearchCondition) + ")";
                    string only = string.Concat(earlier[matched].Select(e => " AND NOT " + e)) + (cond == null ? "" : " AND " + cond);
                    if (cond != null) earlier[matched].Add(cond);
                    switch (clause.Action)
                    {
                        case UpdateMergeAction u:
                            Update((UpdateStatement)ParseStatement("UPDATE " + t + " SET " + string.Join(", ", u.SetClauses.Select(Tsql)) + " FROM " + table + " AS " + t +
                                                                   " INNER JOIN [__merge_source] AS " + s + " ON " + on + " WHERE " + s + ".[__matched] = 1" + only), counted);
                            break;
                        case DeleteMergeAction _:
                            Delete((DeleteStatement)ParseStatement("DELETE " + t + " FROM " + table + " AS " + t + " INNER JOIN [__merge_source] AS " + s + " ON " + on +
                                                                   " WHERE " + s + ".[__matched] = 1" + only), counted);
                            break;
                        case InsertMergeAction i:
                            Insert((InsertStatement)ParseStatement("INSERT INTO " + table + " (" + string.Join(", ", i.Columns.Select(x => "[" + x.MultiPartIdentifier.Identifiers.Last().Value + "]")) + ") SELECT " +
                                                                   string.Join(", ", i.Source.RowValues[0].ColumnValues.Select(Tsql)) + " FROM [__merge_source] AS " + s + " WHERE " + s + ".[__matched] = 0" + only), counted);
                            break;
                    }
                }
                Catalog.Exec(c, "DROP TABLE temp.__merge_source");
            });
            rowCount = counted.Count;
            output.Done(counted.Count, !noCount, 0xC0);
        }
    }
}
