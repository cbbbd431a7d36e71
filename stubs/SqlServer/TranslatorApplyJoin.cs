// Stand-in for SQL Server: an APPLY over a correlated subquery that may give several rows per outer row (the form
// Entity Framework gives a list read per row), run as a join on the subquery's correlation predicates.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    public sealed partial class Translator
    {
        /// <summary>OUTER APPLY (SELECT ... FROM ... WHERE p AND o.a = i.a) d becomes LEFT JOIN (SELECT ..., i.a AS __a0 FROM
        /// ... WHERE p) d ON d.__a0 = o.a, a CROSS APPLY an INNER JOIN: each predicate of the subquery's WHERE that reads
        /// the outer row becomes part of the join's condition, the subquery's columns it reads selected under names of
        /// their own. A predicate other than outer = inner is moved only out of a subquery that keeps each row (no DISTINCT
        /// nor GROUP BY). Null when the subquery has TOP or reads the outer row elsewhere than in its WHERE.</summary>
        QualifiedJoin ApplyAsJoin(TableReference first, QueryDerivedTable d, bool cross)
        {
            if (d?.Alias == null || !(d.QueryExpression is QuerySpecification q) || q.FromClause == null || q.TopRowFilter != null || q.OffsetClause != null)
                return null;
            var inner = new HashSet<string>(Descendants(q).Select(AliasOf).Where(a => a != null), StringComparer.OrdinalIgnoreCase);
            bool IsOuter(ColumnReferenceExpression c)
            {
                var ids = c.MultiPartIdentifier?.Identifiers;
                return ids != null && ids.Count >= 2 && !inner.Contains(ids[ids.Count - 2].Value);
            }
            bool ReadsOuter(TSqlFragment f) => f != null && Descendants(f).OfType<ColumnReferenceExpression>().Any(IsOuter);
            bool ReadsInner(TSqlFragment f) => Descendants(f).OfType<ColumnReferenceExpression>().Any(c => c.ColumnType == Microsoft.SqlServer.TransactSql.ScriptDom.ColumnType.Regular && !IsOuter(c));
            if (q.SelectElements.Any(ReadsOuter) || ReadsOuter(q.FromClause) || ReadsOuter(q.GroupByClause) || ReadsOuter(q.HavingClause)) return null;
            bool collapses = q.UniqueRowFilter == UniqueRowFilter.Distinct || q.GroupByClause != null;

            var conjuncts = new List<BooleanExpression>();
            Conjuncts(q.WhereClause?.SearchCondition, conjuncts);
            var kept = new List<BooleanExpression>();
            var on = new List<BooleanExpression>();
            ColumnReferenceExpression Expose(ScalarExpression e)
            {
                string name = "__a" + q.SelectElements.Count;
                if (q.GroupByClause != null)
                    q.GroupByClause.GroupingSpecifications.Add(new ExpressionGroupingSpecification { Expression = new TSql160Parser(true).ParseExpression(new StringReader(Session.Tsql(e)), out _) });
                q.SelectElements.Add(new SelectScalarExpression { Expression = e, ColumnName = new IdentifierOrValueExpression { Identifier = Id(name) } });
                var c = new ColumnReferenceExpression { MultiPartIdentifier = new MultiPartIdentifier() };
                c.MultiPartIdentifier.Identifiers.Add(Id(d.Alias.Value));
                c.MultiPartIdentifier.Identifiers.Add(Id(name));
                return c;
            }
            foreach (var c in conjuncts)
            {
                if (!ReadsOuter(c)) { kept.Add(c); continue; }
                if (c is BooleanComparisonExpression bc && bc.ComparisonType == BooleanComparisonType.Equals)
                {
                    var pair = !ReadsInner(bc.FirstExpression) && !ReadsOuter(bc.SecondExpression) && ReadsInner(bc.SecondExpression) ? (outer: bc.FirstExpression, own: bc.SecondExpression)
                             : !ReadsInner(bc.SecondExpression) && !ReadsOuter(bc.FirstExpression) && ReadsInner(bc.FirstExpression) ? (outer: bc.SecondExpression, own: bc.FirstExpression)
                             : (outer: null, own: null);
                    if (pair.own != null)
                    {
                        on.Add(new BooleanComparisonExpression { ComparisonType = BooleanComparisonType.Equals, FirstExpression = Expose(pair.own), SecondExpression = pair.outer });
                        continue;
                    }
                }
                if (ReadsInner(c) && (collapses || Descendants(c).OfType<QueryExpression>().Any())) return null;
                Rewrite(c, n => n is ColumnReferenceExpression cr && cr.ColumnType == Microsoft.SqlServer.TransactSql.ScriptDom.ColumnType.Regular && !IsOuter(cr) ? Expose(cr) : n);
                on.Add(c);
            }
            q.WhereClause = kept.Count == 0 ? null : new WhereClause { SearchCondition = All(kept) };
            return new QualifiedJoin
            {
                FirstTableReference = first,
                SecondTableReference = d,
                QualifiedJoinType = cross ? QualifiedJoinType.Inner : QualifiedJoinType.LeftOuter,
                SearchCondition = on.Count == 0
                    ? new BooleanComparisonExpression { ComparisonType = BooleanComparisonType.Equals, FirstExpression = new IntegerLiteral { Value = "1" }, SecondExpression = new IntegerLiteral { Value = "1" } }
                    : All(on),
            };
        }

        /// <summary>The name a table of a FROM goes by inside its query.</summary>
        static string AliasOf(TSqlFragment f)
        {
            switch (f)
            {
                case NamedTableReference nt: return nt.Alias?.Value ?? BaseName(nt.SchemaObject);
                case TableReferenceWithAlias ta: return ta.Alias?.Value;
            }
            return null;
        }

        static void Conjuncts(BooleanExpression b, List<BooleanExpression> into)
        {
            switch (b)
            {
                case null: return;
                case BooleanParenthesisExpression p: Conjuncts(p.Expression, into); return;
                case BooleanBinaryExpression bb when bb.BinaryExpressionType == BooleanBinaryExpressionType.And:
                    Conjuncts(bb.FirstExpression, into);
                    Conjuncts(bb.SecondExpression, into);
                    return;
            }
            into.Add(b);
        }

        static BooleanExpression All(List<BooleanExpression> conjuncts)
        {
            BooleanExpression all = null;
            foreach (var c in conjuncts)
            {
                var p = new BooleanParenthesisExpression { Expression = c };
                all = all == null ? (BooleanExpression)p : new BooleanBinaryExpression { BinaryExpressionType = BooleanBinaryExpressionType.And, FirstExpression = all, SecondExpression = p };
            }
            return all;
        }
    }
}
