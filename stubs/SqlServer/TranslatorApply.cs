// Stand-in for SQL Server: which APPLY subqueries the translator runs (those that give at most one row per outer
// row) and the EXISTS that a CROSS APPLY keeps its outer rows by.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    public sealed partial class Translator
    {
        static readonly HashSet<string> Aggregates = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "sum", "count", "count_big", "min", "max", "avg", "stdev", "stdevp", "var", "varp", "string_agg", "checksum_agg",
        };

        /// <summary>A subquery gives at most one row per outer row when it is TOP 1, has no FROM, aggregates without
        /// GROUP BY, or reads one table whose primary key or a unique key its WHERE sets (key = value not of that table).</summary>
        bool AtMostOneRow(QuerySpecification q)
        {
            if (IsTopOne(q) || q.FromClause == null) return true;
            if (q.GroupByClause == null && q.SelectElements.Any(e =>
                {
                    var inner = new HashSet<TSqlFragment>(Descendants(e).OfType<ScalarSubquery>().SelectMany(Descendants));
                    return Descendants(e).OfType<FunctionCall>().Any(f => f.CallTarget == null && f.OverClause == null && Aggregates.Contains(f.FunctionName.Value) && !inner.Contains(f));
                }))
                return true;
            if (q.FromClause.TableReferences.Count != 1 || !(q.FromClause.TableReferences[0] is NamedTableReference nt) || q.WhereClause == null) return false;
            var def = s.TableDef(BaseName(nt.SchemaObject));
            if (def == null) return false;
            string alias = nt.Alias?.Value ?? BaseName(nt.SchemaObject);
            bool Own(ColumnReferenceExpression c)
            {
                var ids = c.MultiPartIdentifier?.Identifiers;
                if (ids == null || ids.Count == 0) return false;
                return ids.Count == 1 ? def.Column(ids[0].Value) != null : ids[ids.Count - 2].Value.Equals(alias, StringComparison.OrdinalIgnoreCase);
            }
            var set = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            var pending = new Stack<BooleanExpression>();
            pending.Push(q.WhereClause.SearchCondition);
            while (pending.Count > 0)
            {
                switch (pending.Pop())
                {
                    case BooleanParenthesisExpression bp: pending.Push(bp.Expression); break;
                    case BooleanBinaryExpression bb when bb.BinaryExpressionType == BooleanBinaryExpressionType.And:
                        pending.Push(bb.FirstExpression); pending.Push(bb.SecondExpression); break;
                    case BooleanComparisonExpression bc when bc.ComparisonType == BooleanComparisonType.Equals:
                        foreach (var (col, value) in new[] { (bc.FirstExpression, bc.SecondExpression), (bc.SecondExpression, bc.FirstExpression) })
                            if (col is ColumnReferenceExpression cr && Own(cr) && !Descendants(value).OfType<ColumnReferenceExpression>().Any(Own))
                                set.Add(cr.MultiPartIdentifier.Identifiers.Last().Value);
                        break;
                }
            }
            return def.Constraints.Any(k => (k.Kind == "PK" || k.Kind == "UQ") && k.Columns.All(set.Contains))
                || def.Indexes.Any(ix => ix.Unique && ix.Columns.All(set.Contains));
        }

        /// <summary>A CROSS APPLY's outer rows are those for which its subquery gives a row: WHERE (...) AND EXISTS (subquery).</summary>
        static void KeepRowsWhereExists(QuerySpecification spec, QuerySpecification sub)
        {
            var copy = (ScalarSubquery)new TSql160Parser(true).ParseExpression(new StringReader(Session.Tsql(new ScalarSubquery { QueryExpression = sub })), out _);
            BooleanExpression exists = new ExistsPredicate { Subquery = copy };
            if (spec.WhereClause != null)
                exists = new BooleanBinaryExpression { BinaryExpressionType = BooleanBinaryExpressionType.And, FirstExpression = new BooleanParenthesisExpression { Expression = spec.WhereClause.SearchCondition }, SecondExpression = exists };
            spec.WhereClause = new WhereClause { SearchCondition = exists };
        }
    }
}
