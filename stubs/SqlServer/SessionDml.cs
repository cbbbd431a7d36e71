// Stand-in for SQL Server: what INSERT, UPDATE and DELETE take beyond SQLite's own forms: TOP (n) of UPDATE and DELETE,
// DELETE through a common table expression, the OUTPUT clause (its rows to the client or INTO a table) and the
// IGNORE_DUP_KEY option of a key (a row whose key is taken is skipped with a warning).
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    public sealed partial class Session
    {
        static NamedTableReference TableRef(SchemaObjectName name, Identifier alias)
        {
            return new NamedTableReference { SchemaObject = name, Alias = alias };
        }

        static ColumnReferenceExpression Rowid(string qualifier)
        {
            var rid = ColRef("rowid");
            rid.MultiPartIdentifier.Identifiers[0].QuoteType = QuoteType.NotQuoted;
            if (qualifier != null) rid.MultiPartIdentifier.Identifiers.Insert(0, new Identifier { Value = qualifier, QuoteType = QuoteType.SquareBracket });
            return rid;
        }

        /// <summary>rowid IN (SELECT column FROM rows ...).</summary>
        static BooleanExpression RowidIn(ScalarExpression column, QuerySpecification rows)
        {
            rows.SelectElements.Add(new SelectScalarExpression { Expression = column });
            return new InPredicate { Expression = Rowid(null), Subquery = new ScalarSubquery { QueryExpression = rows } };
        }

        /// <summary>UPDATE TOP (n) t SET ... WHERE c (after its FROM is folded into t) updates the rows of
        /// WHERE rowid IN (SELECT TOP (n) t.rowid FROM t WHERE c).</summary>
        static void UpdateTop(UpdateSpecification spec)
        {
            if (spec.TopRowFilter == null) return;
            if (spec.FromClause != null || !(spec.Target is NamedTableReference t) || spec.TopRowFilter.Percent)
                throw new TsqlException(40000, "The SQL Server stand-in runs UPDATE TOP (n) on one table.");
            var rows = new QuerySpecification { FromClause = new FromClause(), WhereClause = spec.WhereClause, TopRowFilter = spec.TopRowFilter };
            rows.FromClause.TableReferences.Add(TableRef(t.SchemaObject, t.Alias));
            spec.WhereClause = new WhereClause { SearchCondition = RowidIn(Rowid(t.Alias?.Value ?? Translator.BaseName(t.SchemaObject)), rows) };
            spec.TopRowFilter = null;
        }

        /// <summary>DELETE [TOP (n)] FROM cte WHERE c, where cte selects from one table b, deletes the rows of b
        /// WHERE rowid IN (SELECT TOP (n) [__rowid] FROM (the cte's query, with b.rowid AS [__rowid]) AS cte WHERE c).</summary>
        static void DeleteThroughCte(DeleteStatement del)
        {
            var spec = del.DeleteSpecification;
            var name = (spec.Target as NamedTableReference)?.SchemaObject;
            var cte = name == null || name.SchemaIdentifier != null ? null : del.WithCtesAndXmlNamespaces?.CommonTableExpressions
                .FirstOrDefault(c => c.ExpressionName.Value.Equals(name.BaseIdentifier.Value, StringComparison.OrdinalIgnoreCase));
            if (cte == null) return;
            if (del.WithCtesAndXmlNamespaces.CommonTableExpressions.Count != 1 || cte.Columns.Count > 0 || spec.FromClause != null || !(cte.QueryExpression is QuerySpecification q) ||
                q.FromClause?.TableReferences.Count != 1 || !(q.FromClause.TableReferences[0] is NamedTableReference b) || q.UniqueRowFilter == UniqueRowFilter.Distinct || q.GroupByClause != null)
                throw new TsqlException(40000, "The SQL Server stand-in deletes through a common table expression only over one table.");
            q.SelectElements.Add(new SelectScalarExpression { Expression = Rowid(b.Alias?.Value ?? Translator.BaseName(b.SchemaObject)), ColumnName = new IdentifierOrValueExpression { Identifier = new Identifier { Value = "__rowid" } } });
            var rows = new QuerySpecification { FromClause = new FromClause(), WhereClause = spec.WhereClause, TopRowFilter = spec.TopRowFilter };
            rows.FromClause.TableReferences.Add(new QueryDerivedTable { QueryExpression = q, Alias = cte.ExpressionName });
            spec.Target = TableRef(b.SchemaObject, null);
            spec.WhereClause = new WhereClause { SearchCondition = RowidIn(ColRef("__rowid"), rows) };
            spec.TopRowFilter = null;
            del.WithCtesAndXmlNamespaces = null;
        }

        /// <summary>The OUTPUT clauses of a statement, taken off it before it is translated.</summary>
        static (OutputClause, OutputIntoClause) TakeOutput(DataModificationSpecification spec)
        {
            var o = (spec.OutputClause, spec.OutputIntoClause);
            spec.OutputClause = null;
            spec.OutputIntoClause = null;
            return o;
        }

        /// <summary>Runs a translated INSERT, UPDATE or DELETE on table and gives the rows it changed. With an OUTPUT
        /// clause, the rows it names (INSERTED.* as they stand after the change, DELETED.* before it) go to the client,
        /// or INTO its table.</summary>
        int RunDml(Prepared p, string table, (OutputClause o, OutputIntoClause into) outputs, bool deleting, IOutput output)
        {
            if (outputs.o == null && outputs.into == null)
                using (var cmd = Command(p)) return cmd.ExecuteNonQuery();
            var elements = (outputs.o?.SelectColumns ?? outputs.into.SelectColumns).Select(Tsql).ToList();
            string prefix = deleting ? "DELETED" : "INSERTED";
            if (elements.Any(e => e.IndexOf(deleting ? "INSERTED." : "DELETED.", StringComparison.OrdinalIgnoreCase) >= 0))
                throw new TsqlException(40000, "The SQL Server stand-in outputs only INSERTED columns of INSERT and UPDATE and DELETED columns of DELETE.");
            var ids = new List<long>();
            AsOne(() =>
            {
                if (deleting) p.Sql = "SELECT rowid" + p.Sql.Substring(p.Sql.IndexOf(" FROM ", StringComparison.OrdinalIgnoreCase));
                else p.Sql += " RETURNING rowid";
                using (var cmd = Command(p))
                using (var r = cmd.ExecuteReader())
                    while (r.Read()) ids.Add(r.GetInt64(0));
                string rows = "SELECT " + string.Join(", ", elements) + " FROM " + table + " AS [" + prefix + "] WHERE rowid IN (" + (ids.Count == 0 ? "NULL" : string.Join(", ", ids)) + ")";
                if (outputs.into != null)
                {
                    string cols = outputs.into.IntoTableColumns.Count == 0 ? "" : " (" + string.Join(", ", outputs.into.IntoTableColumns.Select(Tsql)) + ")";
                    Insert((InsertStatement)ParseStatement("INSERT INTO " + Tsql(outputs.into.IntoTable) + cols + " " + rows), new Counted(output));
                }
                if (outputs.o != null)
                    Select((SelectStatement)ParseStatement(rows + " ORDER BY rowid"), new Counted(output));
                if (deleting && ids.Count > 0)
                    using (var cmd = Command(new Translator(this).Prepare(ParseStatement("DELETE FROM " + table + " WHERE rowid IN (" + string.Join(", ", ids) + ")"), null)))
                        cmd.ExecuteNonQuery();
            });
            return ids.Count;
        }

        /// <summary>The ON CONFLICT clauses that skip a row whose key, kept WITH (IGNORE_DUP_KEY = ON), is taken; an
        /// INSERT ... SELECT gets a WHERE, which SQLite asks for before them.</summary>
        static string IgnoredDupKeys(TableDef def, InsertSpecification spec)
        {
            var keys = def.Constraints.Where(k => (k.Kind == "PK" || k.Kind == "UQ") && k.IgnoreDupKey).Select(k => k.Columns)
                          .Concat(def.Indexes.Where(i => i.Unique && i.IgnoreDupKey).Select(i => i.Columns)).ToList();
            if (keys.Count == 0) return "";
            if (spec.InsertSource is SelectInsertSource sis)
            {
                var all = new QuerySpecification { FromClause = new FromClause(), WhereClause = new WhereClause { SearchCondition = new BooleanComparisonExpression {
                    ComparisonType = BooleanComparisonType.Equals, FirstExpression = new IntegerLiteral { Value = "1" }, SecondExpression = new IntegerLiteral { Value = "1" } } } };
                all.SelectElements.Add(new SelectStarExpression());
                all.FromClause.TableReferences.Add(new QueryDerivedTable { QueryExpression = sis.Select, Alias = new Identifier { Value = "__rows" } });
                sis.Select = all;
            }
            return string.Concat(keys.Select(k => " ON CONFLICT (" + string.Join(", ", k.Select(Catalog.Q)) + ") DO NOTHING"));
        }
    }
}
