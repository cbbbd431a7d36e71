// Stand-in for SQL Server: rewrites ScriptDom's T-SQL syntax trees into SQL that SQLite runs (TOP, ISNULL,
// CONVERT, string +, sys.* names, @@ROWCOUNT ...) and works out the T-SQL type of each result column.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    public sealed class Prepared
    {
        public string Sql;
        public HashSet<string> Variables = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        public List<SqlType> ColumnTypes;      // per select element (null when unknown or a * is present)
        public List<string> ColumnNames;       // per select element: alias, column name or "" for expressions
        public bool HasStar;
        public Dictionary<string, SqlType> StarTypes;   // per column a * reads, its type (when a * is present)
    }

    public sealed partial class Translator
    {
        readonly Session s;
        readonly Dictionary<string, TableDef> scope = new Dictionary<string, TableDef>(StringComparer.OrdinalIgnoreCase);
        readonly List<TableDef> scopeTables = new List<TableDef>();
        readonly Dictionary<string, QueryExpression> derived = new Dictionary<string, QueryExpression>(StringComparer.OrdinalIgnoreCase);
        readonly Dictionary<TSqlFragment, SqlType> types = new Dictionary<TSqlFragment, SqlType>();
        readonly Dictionary<TSqlFragment, SqlType[]> operandTypes = new Dictionary<TSqlFragment, SqlType[]>();
        readonly HashSet<string> vars = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        public Translator(Session s) { this.s = s; }

        static readonly HashSet<string> TFunctions = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "getdate", "getutcdate", "sysdatetime", "len", "datalength", "substring", "charindex", "patindex", "replicate",
            "space", "str", "stuff", "reverse", "ltrim", "rtrim", "trim", "upper", "lower", "replace", "char", "nchar", "ascii",
            "unicode", "concat", "newid", "newsequentialid", "isnumeric", "isdate", "dateadd", "datediff", "datepart", "datename", "year",
            "month", "day", "eomonth", "datefromparts", "round", "floor", "ceiling", "power", "sqrt", "square", "sign", "log", "log10",
            "exp", "pi", "rand", "db_name", "db_id", "user_name", "suser_sname", "suser_name", "host_name", "app_name",
            "serverproperty", "databasepropertyex", "sysutcdatetime", "current_timestamp", "quotename", "fileproperty",
        };

        static readonly HashSet<string> DatePartFirst = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "dateadd", "datediff", "datediff_big", "datepart", "datename" };

        // ---------- entry points ----------

        public Prepared Prepare(TSqlFragment statement, QueryExpression resultQuery)
        {
            Rewrite(statement, InlineFunction);
            Rewrite(statement, ForXmlPath);
            Rewrite(statement, DerivedColumns);
            RewriteApplies(statement);
            CollectScope(statement);
            var p = new Prepared();
            if (resultQuery != null) DescribeResult(resultQuery, p);
            PrepassTypes(statement);
            var rewritten = Walk(statement);
            p.Sql = Generate(rewritten);
            foreach (var v in vars) p.Variables.Add(v);
            return p;
        }

        public string TranslateExpression(string tsql)
        {
            var parser = new TSql160Parser(true);
            var e = parser.ParseExpression(new StringReader(tsql), out IList<ParseError> errs);
            if (errs.Count > 0) return null;
            PrepassTypes(e);
            return Generate(Walk(e));
        }

        public Prepared PrepareExpression(ScalarExpression e)
        {
            var q = new QuerySpecification();
            q.SelectElements.Add(new SelectScalarExpression { Expression = e });
            return Prepare(q, q);
        }

        public Prepared PreparePredicate(BooleanExpression b)
        {
            var cse = new SearchedCaseExpression { ElseExpression = new IntegerLiteral { Value = "0" } };
            cse.WhenClauses.Add(new SearchedWhenClause { WhenExpression = b, ThenExpression = new IntegerLiteral { Value = "1" } });
            var q = new QuerySpecification();
            q.SelectElements.Add(new SelectScalarExpression { Expression = cse });
            return Prepare(q, null);
        }

        // ---------- user functions and FOR XML PATH ----------

        /// <summary>Gives each child of node, its own children first, to f, and puts what f gives back in its place.</summary>
        internal static void Rewrite(TSqlFragment node, Func<TSqlFragment, TSqlFragment> f)
        {
            foreach (var p in Props(node.GetType()))
            {
                var v = p.GetValue(node);
                if (v is TSqlFragment c)
                {
                    Rewrite(c, f);
                    var n = f(c);
                    if (!ReferenceEquals(n, c) && p.CanWrite && p.PropertyType.IsInstanceOfType(n)) p.SetValue(node, n);
                }
                else if (v is IList list)
                    for (int i = 0; i < list.Count; i++)
                    {
                        if (!(list[i] is TSqlFragment cx)) continue;
                        Rewrite(cx, f);
                        var n = f(cx);
                        if (!ReferenceEquals(n, cx) && p.PropertyType.GetGenericArguments()[0].IsInstanceOfType(n)) list[i] = n;
                    }
            }
        }

        /// <summary>A call of a user scalar function (schema.name(...)) whose body returns one expression becomes that
        /// expression, in parentheses, over the call's arguments; another body runs per call, through the SQLite function
        /// t_udf (Session.CallScalarFunction), its value cast to the function's type.</summary>
        TSqlFragment InlineFunction(TSqlFragment node)
        {
            if (!(node is FunctionCall fc) || !(fc.CallTarget is MultiPartIdentifierCallTarget)) return node;
            var def = Catalog.Scalar(s.Conn(), "SELECT definition FROM __tsql_modules WHERE type = 'FN' AND name = " + Catalog.Lit(s.Stored(((MultiPartIdentifierCallTarget)fc.CallTarget).MultiPartIdentifier.Identifiers.Last().Value, fc.FunctionName.Value))) as string;
            if (def == null) throw new TsqlException(4121, "Cannot find either column \"dbo\" or the user-defined function or aggregate \"" + Session.Tsql(fc).Split('(')[0].Trim() + "\", or the name is ambiguous.");
            var fn = new TSql160Parser(true).Parse(new StringReader(def), out IList<ParseError> errs) is TSqlScript sc
                ? sc.Batches.SelectMany(b => b.Statements).OfType<FunctionStatementBody>().FirstOrDefault() : null;
            var statements = fn?.StatementList?.Statements;
            while (statements?.Count == 1 && statements[0] is BeginEndBlockStatement be) statements = be.StatementList.Statements;
            if (!(fn?.ReturnType is ScalarFunctionReturnType rt))
                throw new TsqlException(4121, "Cannot find either column \"dbo\" or the user-defined function or aggregate \"" + Session.Tsql(fc).Split('(')[0].Trim() + "\", or the name is ambiguous.");
            if (fc.Parameters.Count != fn.Parameters.Count)
                throw new TsqlException(313, "An insufficient number of arguments were supplied for the procedure or function " + fn.Name.BaseIdentifier.Value + ".");
            if (statements?.Count != 1 || !(statements[0] is ReturnStatement ret) || ret.Expression == null)
                return new CastCall { DataType = rt.DataType, Parameter = Call("t_udf", new ScalarExpression[] { Str(fc.FunctionName.Value) }.Concat(fc.Parameters).ToArray()) };
            // An inlined body keeps its expression's own type; only the t_udf path below is cast
            // to the return type. SQL Server converts every RETURN value to the declared type, so
            // RETURNS int with RETURN 2.5 gives 2 there but 2.5 here.
            var body = new ParenthesisExpression { Expression = new TSql160Parser(true).ParseExpression(new StringReader(Session.Tsql(ret.Expression)), out errs) };
            Rewrite(body, n => n is VariableReference vr && fn.Parameters.Select(pp => pp.VariableName.Value).ToList().FindIndex(pn => pn.Equals(vr.Name, StringComparison.OrdinalIgnoreCase)) is int i && i >= 0
                ? new TSql160Parser(true).ParseExpression(new StringReader("(" + Session.Tsql(fc.Parameters[i]) + ")"), out errs) : n);
            Rewrite(body, InlineFunction);
            return body;
        }

        /// <summary>A subquery of one unnamed expression FOR XML PATH('') gives its rows' values (XML-escaped, NULLs left
        /// out) joined into one string, NULL when it has no rows: (SELECT group_concat(escaped v, '') FROM (the query) x).</summary>
        TSqlFragment ForXmlPath(TSqlFragment node)
        {
            if (!(node is ScalarSubquery sq) || !(sq.QueryExpression is QuerySpecification q) || !(q.ForClause is XmlForClause x)) return node;
            if (x.Options.Count != 1 || x.Options[0].OptionKind != XmlForClauseOptions.Path || x.Options[0].Value?.Value != "" ||
                q.SelectElements.Count != 1 || !(q.SelectElements[0] is SelectScalarExpression e) || e.ColumnName != null || e.Expression is ColumnReferenceExpression)
                throw new TsqlException(40000, "The SQL Server stand-in runs FOR XML only as PATH('') over one unnamed expression.");
            q.ForClause = null;
            e.ColumnName = new IdentifierOrValueExpression { Identifier = Id("v") };
            var outer = new QuerySpecification { FromClause = new FromClause() };
            // Only &, < and > are escaped here. SQL Server's FOR XML PATH('') also writes a
            // carriage return in the text as &#x0D;, so strings holding one come out differently.
            outer.SelectElements.Add(new SelectScalarExpression { Expression = Template("group_concat(replace(replace(replace([x].[v], '&', '&amp;'), '<', '&lt;'), '>', '&gt;'), '')") });
            outer.FromClause.TableReferences.Add(new QueryDerivedTable { QueryExpression = q, Alias = Id("x") });
            return new ScalarSubquery { QueryExpression = outer };
        }

        /// <summary>SQLite names no derived table's columns after its alias: a VALUES table, (VALUES (...), (...)) AS t(a, b),
        /// becomes the query of its rows, (SELECT ... AS a, ... AS b UNION ALL SELECT ...) AS t, and a query's own
        /// columns take the names listed after its alias.</summary>
        static TSqlFragment DerivedColumns(TSqlFragment node)
        {
            if (node is QueryDerivedTable d && d.Columns.Count > 0)
            {
                var first = d.QueryExpression;
                while (first is BinaryQueryExpression bq) first = bq.FirstQueryExpression;
                while (first is QueryParenthesisExpression qp) first = qp.QueryExpression;
                if (first is QuerySpecification q && q.SelectElements.Count == d.Columns.Count && q.SelectElements.All(e => e is SelectScalarExpression))
                {
                    for (int i = 0; i < d.Columns.Count; i++)
                        ((SelectScalarExpression)q.SelectElements[i]).ColumnName = new IdentifierOrValueExpression { Identifier = Id(d.Columns[i].Value) };
                    d.Columns.Clear();
                }
                return d;
            }
            if (!(node is InlineDerivedTable v)) return node;
            QueryExpression rows = null;
            foreach (var row in v.RowValues)
            {
                var spec = new QuerySpecification();
                for (int i = 0; i < row.ColumnValues.Count; i++)
                    spec.SelectElements.Add(new SelectScalarExpression
                    {
                        Expression = row.ColumnValues[i],
                        ColumnName = rows == null && i < v.Columns.Count ? new IdentifierOrValueExpression { Identifier = Id(v.Columns[i].Value) } : null
                    });
                rows = rows == null ? spec : new BinaryQueryExpression { BinaryQueryExpressionType = BinaryQueryExpressionType.Union, All = true, FirstQueryExpression = rows, SecondQueryExpression = spec };
            }
            return new QueryDerivedTable { QueryExpression = rows, Alias = v.Alias };
        }

        // ---------- OUTER APPLY ----------

        /// <summary>SQLite has no APPLY. An OUTER APPLY over a correlated subquery that gives at most one row per outer row
        /// (see AtMostOneRow) gives each outer row that row (or NULLs), so each column read from it becomes the same
        /// subquery selecting that column alone; a CROSS APPLY also keeps only the outer rows for which the subquery
        /// EXISTS. Over another subquery, the APPLY becomes a join (ApplyAsJoin). Inner queries go first, so a subquery
        /// copied out already holds no APPLY.</summary>
        void RewriteApplies(TSqlFragment statement)
        {
            foreach (var spec in Descendants(statement).OfType<QuerySpecification>().Reverse().ToList())
            {
                if (spec.FromClause == null) continue;
                for (int i = 0; i < spec.FromClause.TableReferences.Count; i++)
                {
                    var applies = new List<QueryDerivedTable>();
                    var crossed = new HashSet<QueryDerivedTable>();
                    spec.FromClause.TableReferences[i] = DropApplies(spec.FromClause.TableReferences[i], applies, crossed);
                    for (int k = 0; k < applies.Count; k++)
                    {
                        ReplaceApplyColumns(spec, applies[k].Alias.Value, (QuerySpecification)applies[k].QueryExpression);
                        // a later apply may read an earlier one's columns
                        for (int m = k + 1; m < applies.Count; m++) ReplaceApplyColumns(applies[m], applies[k].Alias.Value, (QuerySpecification)applies[k].QueryExpression);
                        if (crossed.Contains(applies[k])) KeepRowsWhereExists(spec, (QuerySpecification)applies[k].QueryExpression);
                    }
                }
            }
        }

        TableReference DropApplies(TableReference t, List<QueryDerivedTable> applies, HashSet<QueryDerivedTable> crossed)
        {
            switch (t)
            {
                case UnqualifiedJoin uj when uj.UnqualifiedJoinType == UnqualifiedJoinType.OuterApply || uj.UnqualifiedJoinType == UnqualifiedJoinType.CrossApply:
                {
                    var first = DropApplies(uj.FirstTableReference, applies, crossed);
                    if (!(uj.SecondTableReference is QueryDerivedTable d) || d.Alias == null || !(d.QueryExpression is QuerySpecification q) || !AtMostOneRow(q))
                        return ApplyAsJoin(first, uj.SecondTableReference as QueryDerivedTable, uj.UnqualifiedJoinType == UnqualifiedJoinType.CrossApply)
                            ?? throw new TsqlException(40000, "The SQL Server stand-in runs OUTER APPLY and CROSS APPLY only over a subquery that gives at most one row per outer row (TOP 1, an aggregate without GROUP BY, no FROM, or one table matched on a key), or over one without TOP that reads the outer row in its WHERE alone.");
                    applies.Add(d);
                    if (uj.UnqualifiedJoinType == UnqualifiedJoinType.CrossApply) crossed.Add(d);
                    return first;
                }
                case JoinTableReference j:
                    j.FirstTableReference = DropApplies(j.FirstTableReference, applies, crossed);
                    j.SecondTableReference = DropApplies(j.SecondTableReference, applies, crossed);
                    return j;
                case JoinParenthesisTableReference jp:
                    jp.Join = DropApplies(jp.Join, applies, crossed);
                    return jp;
            }
            return t;
        }

        static bool IsTopOne(QuerySpecification q)
        {
            var e = q.TopRowFilter?.Expression;
            while (e is ParenthesisExpression pe) e = pe.Expression;
            return q.TopRowFilter != null && !q.TopRowFilter.Percent && !q.TopRowFilter.WithTies && e is IntegerLiteral il && il.Value == "1";
        }

        /// <summary>Each alias.column of the query becomes (SELECT TOP 1 that column's expression FROM ... WHERE ... ORDER BY ...).</summary>
        void ReplaceApplyColumns(TSqlFragment node, string alias, QuerySpecification sub)
        {
            string text = Session.Tsql(new ScalarSubquery { QueryExpression = sub });
            ScalarExpression Column(ScalarExpression e)
            {
                var ids = (e as ColumnReferenceExpression)?.MultiPartIdentifier?.Identifiers;
                if (ids == null || ids.Count != 2 || !ids[0].Value.Equals(alias, StringComparison.OrdinalIgnoreCase)) return null;
                var copy = (ScalarSubquery)new TSql160Parser(true).ParseExpression(new StringReader(text), out _);
                var q = (QuerySpecification)copy.QueryExpression;
                var item = q.SelectElements.OfType<SelectScalarExpression>().FirstOrDefault(x => ids[1].Value.Equals(ItemName(x), StringComparison.OrdinalIgnoreCase));
                if (item == null) throw new TsqlException(207, "Invalid column name '" + ids[1].Value + "'.", 16, true);
                q.SelectElements.Clear();
                q.SelectElements.Add(new SelectScalarExpression { Expression = item.Expression });
                return copy;
            }
            foreach (var p in Props(node.GetType()))
            {
                var v = p.GetValue(node);
                if (v is ScalarExpression se && Column(se) is ScalarExpression r && p.CanWrite && p.PropertyType.IsInstanceOfType(r))
                {
                    if (node is SelectScalarExpression sse && sse.ColumnName == null)
                        sse.ColumnName = new IdentifierOrValueExpression { Identifier = Id(((ColumnReferenceExpression)se).MultiPartIdentifier.Identifiers[1].Value) };
                    p.SetValue(node, r);
                }
                else if (v is TSqlFragment c) ReplaceApplyColumns(c, alias, sub);
                else if (v is IList list)
                    for (int i = 0; i < list.Count; i++)
                    {
                        if (list[i] is ScalarExpression le && Column(le) is ScalarExpression lr && p.PropertyType.GetGenericArguments()[0].IsInstanceOfType(lr)) list[i] = lr;
                        else if (list[i] is TSqlFragment lc) ReplaceApplyColumns(lc, alias, sub);
                    }
            }
        }

        // ---------- scope and types ----------

        public static string BaseName(SchemaObjectName n) { return n?.BaseIdentifier?.Value; }

        void CollectScope(TSqlFragment f)
        {
            foreach (var t in Descendants(f).OfType<NamedTableReference>())
            {
                string name = BaseName(t.SchemaObject);
                if (name == null) continue;
                var def = s.TableDef(s.Stored(t.SchemaObject)) ?? s.ViewDef(s.Stored(t.SchemaObject));
                if (def == null) continue;
                scope[name] = def;
                if (t.Alias != null) scope[t.Alias.Value] = def;
                if (!scopeTables.Contains(def)) scopeTables.Add(def);
            }
            foreach (var t in Descendants(f).OfType<InsertSpecification>().Select(i => i.Target).Concat(Descendants(f).OfType<UpdateSpecification>().Select(u => u.Target)).OfType<NamedTableReference>())
            {
                string name = BaseName(t.SchemaObject);
                var def = name == null ? null : s.TableDef(s.Stored(t.SchemaObject));
                if (def != null && !scopeTables.Contains(def)) { scopeTables.Add(def); scope[name] = def; }
            }
            foreach (var d in Descendants(f).OfType<QueryDerivedTable>()) if (d.Alias != null) derived[d.Alias.Value] = d.QueryExpression;
            BindDerived(f, new Dictionary<string, QueryExpression>(StringComparer.OrdinalIgnoreCase));
            // A common table expression read under its name or an alias types its columns as a derived table does.
            var ctes = Descendants(f).OfType<CommonTableExpression>().Where(c => c.ExpressionName != null).ToList();
            foreach (var t in Descendants(f).OfType<NamedTableReference>())
            {
                var cte = ctes.FirstOrDefault(c => string.Equals(c.ExpressionName.Value, BaseName(t.SchemaObject), StringComparison.OrdinalIgnoreCase));
                if (cte != null) derived[t.Alias?.Value ?? cte.ExpressionName.Value] = cte.QueryExpression;
            }
        }

        /// <summary>Each alias.column read from a derived table, bound to the derived table of that alias in its own
        /// query's FROM (or an enclosing one): one statement may name several nested derived tables alike.</summary>
        void BindDerived(TSqlFragment node, Dictionary<string, QueryExpression> visible, Dictionary<string, QueryExpression> own = null)
        {
            if (node is QuerySpecification) own = new Dictionary<string, QueryExpression>(StringComparer.OrdinalIgnoreCase);
            if (node is QuerySpecification qs && qs.FromClause != null)
            {
                visible = new Dictionary<string, QueryExpression>(visible, StringComparer.OrdinalIgnoreCase);
                var pending = new Stack<TableReference>(qs.FromClause.TableReferences);
                while (pending.Count > 0)
                {
                    switch (pending.Pop())
                    {
                        case QueryDerivedTable d when d.Alias != null: visible[d.Alias.Value] = own[d.Alias.Value] = d.QueryExpression; break;
                        case NamedTableReference nt when (nt.Alias?.Value ?? BaseName(nt.SchemaObject)) != null: visible.Remove(nt.Alias?.Value ?? BaseName(nt.SchemaObject)); break;
                        case JoinTableReference j: pending.Push(j.FirstTableReference); pending.Push(j.SecondTableReference); break;
                        case JoinParenthesisTableReference jp: pending.Push(jp.Join); break;
                    }
                }
            }
            if (node is ColumnReferenceExpression cr && cr.MultiPartIdentifier?.Identifiers.Count >= 2 &&
                visible.TryGetValue(cr.MultiPartIdentifier.Identifiers[cr.MultiPartIdentifier.Identifiers.Count - 2].Value, out var q))
                boundDerived[cr] = q;
            // a column named alone, by the one derived table of its query's FROM that names it (when no table has it)
            else if (node is ColumnReferenceExpression one && one.MultiPartIdentifier?.Identifiers.Count == 1 && own != null &&
                     own.Where(v => Names(Ramos(v.Value).FirstOrDefault()).Contains(one.MultiPartIdentifier.Identifiers[0].Value, StringComparer.OrdinalIgnoreCase)).ToList() is var named && named.Count == 1)
                unnamedDerived[one] = named[0];
            foreach (var p in Props(node.GetType()))
            {
                var v = p.GetValue(node);
                if (v is TSqlFragment c) BindDerived(c, visible, own);
                else if (v is IEnumerable list) foreach (var x in list) if (x is TSqlFragment cx) BindDerived(cx, visible, own);
            }
        }

        readonly Dictionary<TSqlFragment, QueryExpression> boundDerived = new Dictionary<TSqlFragment, QueryExpression>();
        readonly Dictionary<TSqlFragment, KeyValuePair<string, QueryExpression>> unnamedDerived = new Dictionary<TSqlFragment, KeyValuePair<string, QueryExpression>>();   // a column named alone: its derived table

        public SqlType ColumnType(ColumnReferenceExpression c)
        {
            var ids = c.MultiPartIdentifier?.Identifiers;
            if (ids == null || ids.Count == 0) return null;
            string col = ids[ids.Count - 1].Value;
            if (ids.Count >= 2 && boundDerived.TryGetValue(c, out var bq)) return DerivedColumnType(ids[ids.Count - 2].Value, bq, col);
            if (ids.Count >= 2)
            {
                if (scope.TryGetValue(ids[ids.Count - 2].Value, out var def)) return def.Column(col)?.SqlType;
                return derived.TryGetValue(ids[ids.Count - 2].Value, out var dq) ? DerivedColumnType(ids[ids.Count - 2].Value, dq, col) : null;
            }
            SqlType found = null;
            foreach (var def in scopeTables)
            {
                var cd = def.Column(col);
                if (cd == null) continue;
                if (found == null) found = cd.SqlType;
                else if (found.ToString() != cd.SqlType.ToString()) return found;
            }
            if (found == null && unnamedDerived.TryGetValue(c, out var ud)) return DerivedColumnType(ud.Key, ud.Value, col);
            if (found == null && s.TryGetVariableType(col, out var vt)) return vt;
            return found;
        }

        /// <summary>The type of a derived table's column: that of the select item of its (first) query named so, or of the
        /// column its * reads.</summary>
        SqlType DerivedColumnType(string alias, QueryExpression q, string col)
        {
            var original = q;
            var ramos = Ramos(q);
            var elementos = ramos.FirstOrDefault()?.SelectElements;
            var item = elementos?.OfType<SelectScalarExpression>().FirstOrDefault(e => string.Equals(col, ItemName(e), StringComparison.OrdinalIgnoreCase));
            derived.Remove(alias);   // inside, the alias names no more this table (nor loops back to it)
            try { return item == null ? StarColumnType(ramos.FirstOrDefault(), col) : ramos.Count == 1 ? Infer(item.Expression) : Highest(Coluna(ramos, elementos.IndexOf(item))); }
            finally { derived[alias] = original; }
        }

        /// <summary>The columns each * of a query reads, under the alias they are read by: those of each table, view and
        /// derived table of its FROM in turn (of the one a qualified * names).</summary>
        IEnumerable<KeyValuePair<string, string>> StarColumns(QuerySpecification q)
        {
            IEnumerable<TableReferenceWithAlias> Sources(TableReference t) => t is JoinTableReference j ? Sources(j.FirstTableReference).Concat(Sources(j.SecondTableReference))
                : t is JoinParenthesisTableReference jp ? Sources(jp.Join) : t is TableReferenceWithAlias a ? new[] { a } : Enumerable.Empty<TableReferenceWithAlias>();
            foreach (var star in q?.SelectElements.OfType<SelectStarExpression>() ?? Enumerable.Empty<SelectStarExpression>())
                foreach (var t in q.FromClause?.TableReferences.SelectMany(Sources) ?? Enumerable.Empty<TableReferenceWithAlias>())
                {
                    string a = t.Alias?.Value ?? BaseName((t as NamedTableReference)?.SchemaObject);
                    if (a == null || (star.Qualifier != null && !a.Equals(star.Qualifier.Identifiers.Last().Value, StringComparison.OrdinalIgnoreCase))) continue;
                    var names = scope.TryGetValue(a, out var def) ? def.Columns.Select(c => c.Name) : derived.TryGetValue(a, out var dq) && Ramos(dq).FirstOrDefault() != q ? Names(Ramos(dq).FirstOrDefault()) : Enumerable.Empty<string>();
                    foreach (var n in names) yield return new KeyValuePair<string, string>(a, n);
                }
        }

        /// <summary>The names of the columns a query gives: its select items', and those its * reads.</summary>
        IEnumerable<string> Names(QuerySpecification q)
        {
            return q == null ? Enumerable.Empty<string>() : q.SelectElements.OfType<SelectScalarExpression>().Select(ItemName).Concat(StarColumns(q).Select(c => c.Value));
        }

        /// <summary>The name a select item gives its column: its alias, or that of the column it reads.</summary>
        static string ItemName(SelectScalarExpression e)
        {
            return e.ColumnName?.Value ?? (e.Expression as ColumnReferenceExpression)?.MultiPartIdentifier?.Identifiers.Last().Value;
        }

        /// <summary>The type of a column a query's * reads: that of the first table, view or derived table that has it.</summary>
        SqlType StarColumnType(QuerySpecification q, string col)
        {
            var c = StarColumns(q).FirstOrDefault(x => x.Value.Equals(col, StringComparison.OrdinalIgnoreCase));
            return c.Key == null ? null : scope.TryGetValue(c.Key, out var def) ? def.Column(col)?.SqlType : DerivedColumnType(c.Key, derived[c.Key], col);
        }

        /// <summary>The queries a UNION/EXCEPT/INTERSECT joins (the query itself when it joins none).</summary>
        static List<QuerySpecification> Ramos(QueryExpression q)
        {
            while (q is QueryParenthesisExpression qp) q = qp.QueryExpression;
            if (q is BinaryQueryExpression b) return Ramos(b.FirstQueryExpression).Concat(Ramos(b.SecondQueryExpression)).ToList();
            return q is QuerySpecification spec ? new List<QuerySpecification> { spec } : new List<QuerySpecification>();
        }

        /// <summary>The i-th select item of each joined query: SQL Server types the column from all of them.</summary>
        static IEnumerable<ScalarExpression> Coluna(List<QuerySpecification> ramos, int i)
        {
            return ramos.Where(r => i < r.SelectElements.Count).Select(r => (r.SelectElements[i] as SelectScalarExpression)?.Expression).Where(e => e != null);
        }

        void DescribeResult(QueryExpression q, Prepared p)
        {
            var ramos = Ramos(q);
            if (ramos.Count == 0) return;
            var spec = ramos[0];
            p.ColumnTypes = new List<SqlType>();
            p.ColumnNames = new List<string>();
            foreach (var el in spec.SelectElements)
            {
                if (el is SelectScalarExpression sse)
                {
                    p.ColumnTypes.Add(ramos.Count == 1 ? Infer(sse.Expression) : Highest(Coluna(ramos, spec.SelectElements.IndexOf(el))));
                    string name = sse.ColumnName?.Value ?? sse.ColumnName?.ValueExpression?.ToString();
                    if (name == null && sse.Expression is ColumnReferenceExpression cr && cr.MultiPartIdentifier != null)
                        name = cr.MultiPartIdentifier.Identifiers.Last().Value;
                    p.ColumnNames.Add(name ?? "");
                }
                else if (el is SelectStarExpression)
                {
                    p.HasStar = true;
                    p.StarTypes = p.StarTypes ?? StarColumns(spec).Select(c => c.Value).Distinct(StringComparer.OrdinalIgnoreCase).ToDictionary(c => c, c => StarColumnType(spec, c), StringComparer.OrdinalIgnoreCase);
                }
                else { p.ColumnTypes.Add(null); p.ColumnNames.Add(""); }
            }
        }

        static SqlType DataType(DataTypeReference d, bool forConvert)
        {
            if (d is SqlDataTypeReference sd)
            {
                string name = sd.SqlDataTypeOption.ToString().ToLowerInvariant();
                if (sd.Parameters.Count == 0 && forConvert && (name == "varchar" || name == "nvarchar" || name == "char" || name == "nchar" || name == "varbinary" || name == "binary"))
                    return SqlType.Parse(name + "(30)");
                string args = string.Join(",", sd.Parameters.Select(x => x is MaxLiteral ? "max" : x.Value));
                return SqlType.Parse(args.Length == 0 ? name : name + "(" + args + ")");
            }
            if (d is XmlDataTypeReference) return new SqlType("xml");
            if (d is UserDataTypeReference ud) return SqlType.Parse(ud.Name.BaseIdentifier.Value);
            return null;
        }

        public static string TypeText(DataTypeReference d, bool forConvert = false)
        {
            var t = DataType(d, forConvert);
            if (t != null) return t.ToString();
            if (d is SqlDataTypeReference sd) return sd.SqlDataTypeOption.ToString().ToLowerInvariant();
            return d?.Name?.BaseIdentifier?.Value ?? "sql_variant";
        }

        public SqlType Infer(ScalarExpression e)
        {
            switch (e)
            {
                case null: return null;
                case ColumnReferenceExpression c: return ColumnType(c);
                case IntegerLiteral i: return long.TryParse(i.Value, out var l) && (l > int.MaxValue || l < int.MinValue) ? SqlType.Decimal(19, 0) : SqlType.Int;
                case NumericLiteral n:
                {
                    string v = n.Value.TrimStart('-', '+');
                    int dot = v.IndexOf('.');
                    int scale = dot < 0 ? 0 : v.Length - dot - 1;
                    int prec = Math.Max(1, v.Replace(".", "").TrimStart('0').Length);
                    return SqlType.Decimal(Math.Max(prec, scale), scale);
                }
                case RealLiteral _: return SqlType.Float;
                case MoneyLiteral _: return SqlType.Money;
                case StringLiteral sl: return sl.IsNational ? SqlType.NVarChar(Math.Max(1, sl.Value.Length)) : SqlType.VarChar(Math.Max(1, sl.Value.Length));
                case NullLiteral _: return null;
                case BinaryLiteral _: return new SqlType("varbinary", 8000);
                case VariableReference vr: return s.TryGetVariableType(vr.Name, out var vt) ? vt : null;
                case GlobalVariableExpression g:
                    switch (g.Name.ToLowerInvariant())
                    {
                        case "@@identity": return SqlType.Decimal(38, 0);
                        case "@@version": case "@@servername": case "@@servicename": case "@@language": return SqlType.NVarChar(300);
                        case "@@spid": case "@@langid": case "@@procid": return new SqlType("smallint");
                        default: return SqlType.Int;
                    }
                case ParenthesisExpression pe: return Infer(pe.Expression);
                case UnaryExpression ue: return Infer(ue.Expression);
                case ScalarSubquery sq:
                {
                    var q = sq.QueryExpression;
                    while (q is BinaryQueryExpression b) q = b.FirstQueryExpression;
                    while (q is QueryParenthesisExpression qp) q = qp.QueryExpression;
                    if (q is QuerySpecification spec && spec.SelectElements.FirstOrDefault() is SelectScalarExpression se) return Infer(se.Expression);
                    return null;
                }
                case ConvertCall cc: return DataType(cc.DataType, true);
                case CastCall ca: return DataType(ca.DataType, true);
                case TryConvertCall tc: return DataType(tc.DataType, true);
                case TryCastCall tca: return DataType(tca.DataType, true);
                case SearchedCaseExpression sc: return Highest(sc.WhenClauses.Select(w => w.ThenExpression).Concat(new[] { sc.ElseExpression }));
                case SimpleCaseExpression sc2: return Highest(sc2.WhenClauses.Select(w => w.ThenExpression).Concat(new[] { sc2.ElseExpression }));
                case CoalesceExpression co: return Highest(co.Expressions);
                case NullIfExpression ni: return Infer(ni.FirstExpression);
                case IIfCall ii: return Highest(new[] { ii.ThenExpression, ii.ElseExpression });
                case LeftFunctionCall lf: return Infer(lf.Parameters.FirstOrDefault()) is SqlType lt && lt.IsString ? lt : SqlType.VarChar(8000);
                case RightFunctionCall rf: return Infer(rf.Parameters.FirstOrDefault()) is SqlType rt && rt.IsString ? rt : SqlType.VarChar(8000);
                case ParameterlessCall pc: return pc.ParameterlessCallType == ParameterlessCallType.CurrentTimestamp ? SqlType.DateTime : SqlType.NVarChar(128);
                case BinaryExpression be: return InferBinary(be);
                case FunctionCall fc: return InferFunction(fc);
            }
            return null;
        }

        SqlType Highest(IEnumerable<ScalarExpression> es)
        {
            SqlType best = null;
            int whole = 0, scale = 0;   // digits before and after the point a decimal result must hold
            int texto = 0;              // the longest string branch (-1: max), which a string result holds
            foreach (var e in es)
            {
                var t = Infer(e);
                if (t == null) continue;
                if (t.IsString && texto >= 0) texto = t.Length < 0 ? -1 : Math.Max(texto, t.Length);
                if (t.IsExactNumeric || t.IsInteger || t.Name == "bit")
                {
                    int sc = t.Name == "decimal" || t.Name == "numeric" ? t.Scale : t.Name.EndsWith("money") ? 4 : 0;
                    int pr = t.Name == "decimal" || t.Name == "numeric" ? t.Precision : t.Name == "money" || t.Name == "bigint" ? 19 : t.Name == "smallint" ? 5 : t.Name == "tinyint" ? 3 : t.Name == "bit" ? 1 : 10;
                    whole = Math.Max(whole, pr - sc); scale = Math.Max(scale, sc);
                }
                if (best == null || t.Precedence > best.Precedence) best = t;
                else if (t.Precedence == best.Precedence && t.IsString && (t.Length < 0 || (best.Length >= 0 && t.Length > best.Length))) best = t;
            }
            if (best != null && (best.Name == "decimal" || best.Name == "numeric")) return SqlType.Decimal(Math.Min(38, whole + scale), scale);
            if (best != null && best.IsString && best.Length >= 0 && (texto < 0 || texto > best.Length)) return new SqlType(best.Name, texto);
            return best;
        }

        SqlType InferBinary(BinaryExpression be)
        {
            SqlType a = Infer(be.FirstExpression), b = Infer(be.SecondExpression);
            if (a == null) return b;
            if (b == null) return a;
            if (be.BinaryExpressionType == BinaryExpressionType.Add && a.IsString && b.IsString)
            {
                bool uni = a.IsUnicode || b.IsUnicode;
                int len = a.Length < 0 || b.Length < 0 ? -1 : Math.Min(uni ? 4000 : 8000, a.Length + b.Length);
                return new SqlType(uni ? "nvarchar" : "varchar", len);
            }
            var hi = a.Precedence >= b.Precedence ? a : b;
            var lo = ReferenceEquals(hi, a) ? b : a;
            if (hi.IsString) return lo.IsString ? hi : lo;
            // A decimal result is always typed with precision 38 here, and a product's or
            // quotient's scale is capped at 12. SQL Server derives both from the operands:
            // decimal(5,2) * decimal(5,2) is decimal(11,4) there, but decimal(38,4) here.
            if ((hi.Name == "decimal" || hi.Name == "numeric"))
            {
                int sa = a.Name == "decimal" || a.Name == "numeric" ? a.Scale : a.Name.EndsWith("money") ? 4 : 0;
                int sb = b.Name == "decimal" || b.Name == "numeric" ? b.Scale : b.Name.EndsWith("money") ? 4 : 0;
                int scale;
                switch (be.BinaryExpressionType)
                {
                    case BinaryExpressionType.Multiply: scale = Math.Min(sa + sb, 12); break;
                    case BinaryExpressionType.Divide: scale = Math.Min(Math.Max(6, sa + 6), 12); break;
                    default: scale = Math.Max(sa, sb); break;
                }
                return SqlType.Decimal(38, scale);
            }
            return hi;
        }

        SqlType InferFunction(FunctionCall fc)
        {
            string name = fc.FunctionName.Value.ToLowerInvariant();
            if (name.StartsWith("t_")) name = name.Substring(2);
            var a0 = fc.Parameters.Count > 0 ? fc.Parameters[0] : null;
            switch (name)
            {
                case "isnull": case "ifnull": return Infer(a0) ?? (fc.Parameters.Count > 1 ? Infer(fc.Parameters[1]) : null);
                case "group_concat": return SqlType.NVarChar(-1);   // a FOR XML PATH('') list (ForXmlPath)
                case "count": return SqlType.Int;
                case "count_big": return SqlType.BigInt;
                case "sum":
                {
                    var t = Infer(a0);
                    if (t == null) return null;
                    if (t.Name == "int" || t.Name == "smallint" || t.Name == "tinyint") return SqlType.Int;
                    if (t.Name == "decimal" || t.Name == "numeric") return SqlType.Decimal(38, t.Scale);
                    if (t.Name == "smallmoney") return SqlType.Money;
                    // A string argument to SUM is typed as float here. SQL Server refuses SUM over
                    // varchar or nvarchar with an operand-type error rather than adding the
                    // values.
                    if (t.IsString) return SqlType.Float;
                    return t;
                }
                case "avg":
                {
                    var t = Infer(a0);
                    if (t == null) return null;
                    if (t.Name == "decimal" || t.Name == "numeric") return SqlType.Decimal(38, Math.Max(6, t.Scale));
                    if (t.Name == "smallint" || t.Name == "tinyint") return SqlType.Int;
                    if (t.Name == "smallmoney") return SqlType.Money;
                    return t;
                }
                case "min": case "max": case "abs": case "round": case "floor": case "ceiling": return Infer(a0);
                case "len": case "charindex": case "patindex": case "datalength": case "datediff": case "datepart": case "year": case "month":
                case "day": case "ascii": case "unicode": case "isnumeric": case "isdate": case "db_id": case "object_id": case "sign": case "col_length": case "schema_id":
                    return SqlType.Int;
                case "dateadd":
                {
                    var t = fc.Parameters.Count > 2 ? Infer(fc.Parameters[2]) : null;
                    return t != null && t.IsDate ? t : SqlType.DateTime;
                }
                case "getdate": case "getutcdate": case "current_timestamp": return SqlType.DateTime;
                case "sysdatetime": case "sysutcdatetime": return new SqlType("datetime2", 0, 0, 7);
                case "eomonth": case "datefromparts": return new SqlType("date");
                case "datename": return SqlType.NVarChar(30);
                case "substring": case "upper": case "lower": case "ltrim": case "rtrim": case "trim": case "replace": case "replicate": case "reverse": case "stuff":
                {
                    var t = Infer(a0);
                    return t != null && t.IsString ? (t.Name == "char" ? SqlType.VarChar(t.Length) : t.Name == "nchar" ? SqlType.NVarChar(t.Length) : t.Name == "text" ? SqlType.VarChar(-1) : t) : SqlType.VarChar(8000);
                }
                case "space": return SqlType.VarChar(8000);
                case "quotename": return SqlType.NVarChar(258);
                case "str": return SqlType.VarChar(10);
                case "char": return new SqlType("char", 1);
                case "nchar": return new SqlType("nchar", 1);
                case "concat": return fc.Parameters.Any(p => Infer(p)?.IsUnicode == true) ? SqlType.NVarChar(4000) : SqlType.VarChar(8000);
                case "power": case "sqrt": case "square": case "log": case "log10": case "exp": case "pi": case "rand": return SqlType.Float;
                case "newid": case "newsequentialid": return SqlType.UniqueIdentifier;
                case "scope_identity": case "ident_current": return SqlType.Decimal(38, 0);
                case "db_name": case "user_name": case "suser_sname": case "suser_name": case "host_name": case "app_name": case "object_name": case "schema_name":
                    return SqlType.NVarChar(128);
                case "serverproperty": case "databasepropertyex": return SqlType.NVarChar(128);
            }
            return null;
        }

        void PrepassTypes(TSqlFragment f)
        {
            foreach (var n in Descendants(f))
            {
                switch (n)
                {
                    case ConvertCall cc: types[cc] = Infer(cc.Parameter); break;
                    case CastCall ca: types[ca] = Infer(ca.Parameter); break;
                    case TryConvertCall tc: types[tc] = Infer(tc.Parameter); break;
                    case TryCastCall tca: types[tca] = Infer(tca.Parameter); break;
                    case BinaryExpression be when be.BinaryExpressionType == BinaryExpressionType.Add || be.BinaryExpressionType == BinaryExpressionType.Subtract:
                        types[be.FirstExpression] = Infer(be.FirstExpression);
                        types[be.SecondExpression] = Infer(be.SecondExpression);
                        break;
                    case BinaryExpression bd when bd.BinaryExpressionType == BinaryExpressionType.Divide:
                        operandTypes[bd] = new[] { Infer(bd.FirstExpression), Infer(bd.SecondExpression) };
                        break;
                    // the operands' types, kept under the predicate: the walk replaces rewritten operands
                    case BooleanComparisonExpression bc: operandTypes[bc] = new[] { Infer(bc.FirstExpression), Infer(bc.SecondExpression) }; break;
                    // ISNULL answers in its first argument's type: a string literal replacement is converted to it
                    case FunctionCall fi when fi.FunctionName.Value.Equals("isnull", StringComparison.OrdinalIgnoreCase) && fi.Parameters.Count == 2 && fi.Parameters[1] is StringLiteral:
                        types[fi.Parameters[1]] = Infer(fi.Parameters[0]);
                        break;
                    case BooleanTernaryExpression bt: operandTypes[bt] = new[] { Infer(bt.FirstExpression), Infer(bt.SecondExpression), Infer(bt.ThirdExpression) }; break;
                    case InPredicate ip: operandTypes[ip] = new[] { Infer(ip.Expression) }.Concat(ip.Values.Select(Infer)).ToArray(); break;
                }
            }
        }

        // ---------- tree walking ----------

        static readonly Dictionary<Type, PropertyInfo[]> PropCache = new Dictionary<Type, PropertyInfo[]>();

        static PropertyInfo[] Props(Type t)
        {
            lock (PropCache)
            {
                if (!PropCache.TryGetValue(t, out var ps))
                {
                    ps = t.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                          .Where(p => p.GetIndexParameters().Length == 0 && p.Name != "ScriptTokenStream" &&
                                      (typeof(TSqlFragment).IsAssignableFrom(p.PropertyType) ||
                                       (p.PropertyType.IsGenericType && p.PropertyType.GetGenericArguments().Length == 1 &&
                                        typeof(TSqlFragment).IsAssignableFrom(p.PropertyType.GetGenericArguments()[0]) &&
                                        typeof(IEnumerable).IsAssignableFrom(p.PropertyType))))
                          .ToArray();
                    PropCache[t] = ps;
                }
                return ps;
            }
        }

        public static IEnumerable<TSqlFragment> Descendants(TSqlFragment f)
        {
            if (f == null) yield break;
            var stack = new Stack<TSqlFragment>();
            stack.Push(f);
            while (stack.Count > 0)
            {
                var n = stack.Pop();
                yield return n;
                foreach (var p in Props(n.GetType()))
                {
                    var v = p.GetValue(n);
                    if (v is TSqlFragment c) stack.Push(c);
                    else if (v is IEnumerable list) foreach (var x in list) if (x is TSqlFragment cx) stack.Push(cx);
                }
            }
        }

        TSqlFragment Walk(TSqlFragment node)
        {
            if (node == null) return null;
            foreach (var p in Props(node.GetType()))
            {
                var v = p.GetValue(node);
                if (v is TSqlFragment c)
                {
                    var n = Walk(c);
                    if (!ReferenceEquals(n, c) && p.CanWrite)
                    {
                        if (p.PropertyType.IsInstanceOfType(n)) p.SetValue(node, n);
                        else if (n is ScalarExpression se && p.PropertyType.IsAssignableFrom(typeof(ParenthesisExpression)))
                            p.SetValue(node, new ParenthesisExpression { Expression = se });
                    }
                }
                else if (v is IList list)
                {
                    var et = p.PropertyType.GetGenericArguments()[0];
                    for (int i = 0; i < list.Count; i++)
                    {
                        if (!(list[i] is TSqlFragment cx)) continue;
                        var n = Walk(cx);
                        if (!ReferenceEquals(n, cx))
                        {
                            if (et.IsInstanceOfType(n)) list[i] = n;
                            else if (n is ScalarExpression se && et.IsAssignableFrom(typeof(ParenthesisExpression))) list[i] = new ParenthesisExpression { Expression = se };
                        }
                    }
                }
            }
            return Transform(node);
        }

        static Identifier Id(string v) { return new Identifier { Value = v, QuoteType = QuoteType.SquareBracket }; }
        static StringLiteral Str(string v) { return new StringLiteral { Value = v ?? "" }; }

        static FunctionCall Call(string name, params ScalarExpression[] args)
        {
            var f = new FunctionCall { FunctionName = new Identifier { Value = name } };
            foreach (var a in args) f.Parameters.Add(a ?? new NullLiteral { Value = "NULL" });
            return f;
        }

        public static string MapTableName(SchemaObjectName so, Session session = null)
        {
            string bas = so.BaseIdentifier.Value.TrimEnd(' ');
            string schema = so.SchemaIdentifier?.Value;
            if (schema != null && schema.Equals("sys", StringComparison.OrdinalIgnoreCase)) return "sys_" + bas.ToLowerInvariant();
            if (schema != null && schema.Equals("information_schema", StringComparison.OrdinalIgnoreCase)) return "information_schema_" + bas.ToLowerInvariant();
            if (schema == null && bas.StartsWith("sys", StringComparison.OrdinalIgnoreCase) && SysLegacy.Contains(bas)) return bas.ToLowerInvariant();
            return session == null ? bas : session.Stored(schema, bas);
        }

        static readonly HashSet<string> SysLegacy = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "sysobjects", "syscolumns", "sysindexes", "sysusers", "sysfiles", "sysdatabases", "syslogins", "sysprocesses" };

        static SchemaObjectName OneName(string name)
        {
            var so = new SchemaObjectName();
            so.Identifiers.Add(Id(name));
            return so;
        }

        TSqlFragment Transform(TSqlFragment node)
        {
            switch (node)
            {
                case NamedTableReference nt:
                {
                    string mapped = MapTableName(nt.SchemaObject, s);
                    if (mapped.Equals("sys_databases", StringComparison.OrdinalIgnoreCase) || mapped.Equals("sysdatabases", StringComparison.OrdinalIgnoreCase)) s.RefreshDatabases();
                    if (mapped.Equals("sys_syslogins", StringComparison.OrdinalIgnoreCase) || mapped.Equals("syslogins", StringComparison.OrdinalIgnoreCase)) s.RefreshLogins();
                    // an object of another schema than dbo is read under its own name (crm.X.Col as X.Col)
                    if (nt.Alias == null && mapped.Contains('.')) nt.Alias = Id(BaseName(nt.SchemaObject).TrimEnd(' '));
                    nt.SchemaObject = OneName(mapped);
                    // Table hints such as WITH (NOLOCK) or WITH (INDEX(...)) are thrown away here,
                    // so they change neither locking nor plan choice, whereas SQL Server applies
                    // them.
                    nt.TableHints.Clear();
                    return nt;
                }
                case SchemaObjectFunctionTableReference sf:
                {
                    return new NamedTableReference { SchemaObject = OneName(MapTableName(sf.SchemaObject, s)), Alias = sf.Alias };
                }
                case ColumnReferenceExpression cr:
                {
                    var ids = cr.MultiPartIdentifier?.Identifiers;
                    // A server, database or schema prefix on a column is dropped here, leaving
                    // only table.column, so db.dbo.T.Col reads as T.Col. SQL Server resolves such
                    // a name against the database and schema it names.
                    if (ids != null && ids.Count > 2) while (ids.Count > 2) ids.RemoveAt(0);
                    // the database's collation is the columns' own
                    if (cr.Collation?.Value.Equals("DATABASE_DEFAULT", StringComparison.OrdinalIgnoreCase) == true) cr.Collation = null;
                    return cr;
                }
                case StringLiteral sl:
                    sl.IsNational = false;
                    return sl;
                case GlobalVariableExpression g:
                {
                    string n = "@__" + g.Name.Substring(2).ToLowerInvariant();
                    vars.Add(n);
                    return new VariableReference { Name = n };
                }
                case VariableReference vr:
                    vars.Add(vr.Name);
                    return vr;
                case ParameterlessCall pc:
                    // USER, CURRENT_USER, SESSION_USER and SYSTEM_USER all give the fixed string
                    // 'dbo' here. SQL Server gives the name of the current database user or login,
                    // which need not be dbo.
                    return pc.ParameterlessCallType == ParameterlessCallType.CurrentTimestamp ? Call("t_getdate") : (ScalarExpression)Str("dbo");
                case LeftFunctionCall lf: return Call("t_left", lf.Parameters.ToArray());
                case RightFunctionCall rf: return Call("t_right", rf.Parameters.ToArray());
                case ConvertCall cc: return Call("t_convert", Str(TypeText(cc.DataType, true)), cc.Parameter, cc.Style, Str(types.TryGetValue(cc, out var t1) ? t1?.ToString() : null), new IntegerLiteral { Value = "0" });
                case CastCall ca: return Call("t_convert", Str(TypeText(ca.DataType, true)), ca.Parameter, null, Str(types.TryGetValue(ca, out var t2) ? t2?.ToString() : null), new IntegerLiteral { Value = "0" });
                case TryConvertCall tc: return Call("t_convert", Str(TypeText(tc.DataType, true)), tc.Parameter, tc.Style, Str(types.TryGetValue(tc, out var t3) ? t3?.ToString() : null), new IntegerLiteral { Value = "1" });
                case TryCastCall tca: return Call("t_convert", Str(TypeText(tca.DataType, true)), tca.Parameter, null, Str(types.TryGetValue(tca, out var t4) ? t4?.ToString() : null), new IntegerLiteral { Value = "1" });
                case BinaryExpression be when be.BinaryExpressionType == BinaryExpressionType.Add || be.BinaryExpressionType == BinaryExpressionType.Subtract:
                {
                    types.TryGetValue(be.FirstExpression, out var ta);
                    types.TryGetValue(be.SecondExpression, out var tb);
                    bool numA = ta != null && ta.IsNumeric, numB = tb != null && tb.IsNumeric;
                    if ((numA && numB) || (numA && be.SecondExpression is Literal && !(be.SecondExpression is StringLiteral)) || (numB && be.FirstExpression is Literal && !(be.FirstExpression is StringLiteral)))
                        return be;
                    if (be.FirstExpression is IntegerLiteral && be.SecondExpression is IntegerLiteral) return be;
                    if (be.BinaryExpressionType == BinaryExpressionType.Add)
                        return Call("t_add", be.FirstExpression, be.SecondExpression, Str(ta?.ToString()), Str(tb?.ToString()));
                    return Call("t_sub", be.FirstExpression, be.SecondExpression, Str(ta?.ToString()));
                }
                case BinaryExpression bd when bd.BinaryExpressionType == BinaryExpressionType.Divide:
                    // only int by int divides whole; a decimal, money or float operand holding a whole number does not
                    if (operandTypes.TryGetValue(bd, out var dt) && dt.Any(x => x != null && x.IsNumeric && !x.IsInteger && x.Name != "bit"))
                        return Call("t_div", bd.FirstExpression, bd.SecondExpression, Str("float"));
                    if (bd.SecondExpression is IntegerLiteral il && il.Value != "0") return bd;
                    if (bd.SecondExpression is NumericLiteral nl && decimal.TryParse(nl.Value, NumberStyles.Float, CultureInfo.InvariantCulture, out var dv) && dv != 0) return bd;
                    return Call("t_div", bd.FirstExpression, bd.SecondExpression);
                case FunctionCall fc: return TransformFunction(fc);
                case StatementWithCtesAndXmlNamespaces sw:
                    sw.OptimizerHints.Clear();   // OPTION (MAXRECURSION 0, LOOP JOIN, OPTIMIZE FOR ...): SQLite takes no query hints
                    return sw;
                case QuerySpecification qs:
                {
                    // TOP n PERCENT is dropped here with no limit put in its place, so every row
                    // comes back, whereas SQL Server returns only that share of the rows. TOP ...
                    // WITH TIES becomes a plain LIMIT, so rows tied with the last one are left
                    // out, whereas SQL Server returns them too.
                    if (qs.TopRowFilter != null)
                    {
                        if (!qs.TopRowFilter.Percent && qs.OffsetClause == null)
                            qs.OffsetClause = new OffsetClause { OffsetExpression = new IntegerLiteral { Value = "0" }, FetchExpression = qs.TopRowFilter.Expression };
                        qs.TopRowFilter = null;
                    }
                    return qs;
                }
                case BooleanComparisonExpression bc when operandTypes.TryGetValue(bc, out var ct):
                {
                    bc.SecondExpression = CoerceOperand(ct[0], bc.SecondExpression, ct[1]);
                    bc.FirstExpression = CoerceOperand(ct[1], bc.FirstExpression, ct[0]);
                    return bc;
                }
                case BooleanTernaryExpression bt when operandTypes.TryGetValue(bt, out var tt):
                    bt.FirstExpression = CoerceOperand(tt[1] ?? tt[2], bt.FirstExpression, tt[0]);
                    bt.SecondExpression = CoerceOperand(tt[0], bt.SecondExpression, tt[1]);
                    bt.ThirdExpression = CoerceOperand(tt[0], bt.ThirdExpression, tt[2]);
                    return bt;
                case InPredicate ip when operandTypes.TryGetValue(ip, out var it) && it.Length == ip.Values.Count + 1:
                    for (int i = 0; i < ip.Values.Count; i++) ip.Values[i] = CoerceOperand(it[0], ip.Values[i], it[i + 1]);
                    ip.Expression = CoerceOperand(it.Skip(1).Where(x => x != null && x.IsNumeric).OrderByDescending(x => x.Precedence).FirstOrDefault(), ip.Expression, it[0]);
                    return ip;
                case InsertSpecification isp:
                    isp.InsertOption = InsertOption.Into;
                    if (isp.Target is NamedTableReference into) into.Alias = null;
                    return isp;
                case UpdateSpecification us:
                    foreach (var sc in us.SetClauses.OfType<AssignmentSetClause>())
                    {
                        if (sc.Column != null)
                        {
                            var ids = sc.Column.MultiPartIdentifier.Identifiers;
                            while (ids.Count > 1) ids.RemoveAt(0);
                            if (sc.AssignmentKind != AssignmentKind.Equals)
                            {
                                var op = sc.AssignmentKind == AssignmentKind.AddEquals ? BinaryExpressionType.Add : sc.AssignmentKind == AssignmentKind.SubtractEquals ? BinaryExpressionType.Subtract :
                                         sc.AssignmentKind == AssignmentKind.MultiplyEquals ? BinaryExpressionType.Multiply : sc.AssignmentKind == AssignmentKind.DivideEquals ? BinaryExpressionType.Divide : BinaryExpressionType.Modulo;
                                var colCopy = new ColumnReferenceExpression { MultiPartIdentifier = new MultiPartIdentifier() };
                                colCopy.MultiPartIdentifier.Identifiers.Add(Id(ids[0].Value));
                                sc.NewValue = new BinaryExpression { BinaryExpressionType = op, FirstExpression = colCopy, SecondExpression = sc.NewValue };
                                sc.AssignmentKind = AssignmentKind.Equals;
                            }
                        }
                    }
                    return us;
            }
            return node;
        }

        /// <summary>A string compared with a date or a number (or uniqueidentifier) becomes that type, a date read by the
        /// session's DATEFORMAT, as SQL Server converts it by type precedence: a literal here, any other string when the
        /// query runs (one that is no number fails with 245); a value of a type not worked out here, when it is a string.</summary>
        ScalarExpression CoerceOperand(SqlType t, ScalarExpression value, SqlType valueType)
        {
            if (t == null || t.IsString || !(t.IsDate || t.IsNumeric || t.Name == "uniqueidentifier")) return value;
            if (value is StringLiteral sl)
            {
                try
                {
                    var r = Functions.Convert(s, t.ToString(), sl.Value, -1, "varchar", false);
                    if (r is long l) return new IntegerLiteral { Value = l.ToString(CultureInfo.InvariantCulture) };
                    if (r is double d) return new NumericLiteral { Value = d.ToString("R", CultureInfo.InvariantCulture) };
                    if (r is string str) return Str(str);
                }
                catch (TsqlException) { if (t.IsNumeric) valueType = Infer(sl); }
                if (!t.IsNumeric || valueType == null) return value;
            }
            if (t.IsNumeric && valueType == null && !(value is Literal)) return Call("t_tonumber", value, Str(t.ToString()));
            if ((t.IsDate || t.IsNumeric) && valueType != null && valueType.IsString)
                return Call("t_convert", Str(t.ToString()), value, null, Str(valueType.ToString()), new IntegerLiteral { Value = "0" });
            return value;
        }

        ScalarExpression Template(string tsql, params ScalarExpression[] args)
        {
            var parser = new TSql160Parser(true);
            var e = parser.ParseExpression(new StringReader(tsql), out IList<ParseError> errs);
            if (errs.Count > 0) throw new InvalidOperationException("template: " + tsql);
            if (args.Length > 0)
            {
                foreach (var n in Descendants(e).ToList())
                {
                    foreach (var p in Props(n.GetType()))
                    {
                        var v = p.GetValue(n);
                        if (v is VariableReference vr && vr.Name.StartsWith("@__a") && p.CanWrite) p.SetValue(n, args[int.Parse(vr.Name.Substring(4))]);
                        else if (v is IList list)
                            for (int i = 0; i < list.Count; i++)
                                if (list[i] is VariableReference lv && lv.Name.StartsWith("@__a")) list[i] = args[int.Parse(lv.Name.Substring(4))];
                    }
                }
            }
            return e;
        }

        static string StripSchema(string name)
        {
            if (name == null) return null;
            var parts = name.Split('.');
            return parts[parts.Length - 1].Trim('[', ']', '"');
        }

        ScalarExpression TransformFunction(FunctionCall fc)
        {
            string name = fc.FunctionName.Value.ToLowerInvariant();
            if (fc.CallTarget != null) return fc;
            var ps = fc.Parameters;
            switch (name)
            {
                case "isnull":
                    if (ps.Count == 2 && ps[1] is StringLiteral sn && types.TryGetValue(sn, out var tn) && tn != null && (tn.IsNumeric || tn.IsDate))
                        ps[1] = Call("t_convert", Str(tn.ToString()), sn, null, Str("varchar"), new IntegerLiteral { Value = "0" });
                    fc.FunctionName = new Identifier { Value = "ifnull" }; return fc;
                case "count_big": fc.FunctionName = new Identifier { Value = "count" }; return fc;
                case "scope_identity": vars.Add("@__identity"); return new VariableReference { Name = "@__identity" };
                case "object_id":
                    if (ps.Count > 0 && ps[0] is StringLiteral ol)
                    {
                        string n = StripSchema(ol.Value);
                        if (n.StartsWith("#") || ol.Value.StartsWith("tempdb", StringComparison.OrdinalIgnoreCase))
                            return Template("(SELECT t_objid(name) FROM sqlite_temp_master WHERE name = @__a0 AND type = 'table')", Str(n));
                    }
                    return Template("(SELECT object_id FROM sys_objects WHERE object_id = t_objid(@__a0))", StoredName(ps[0]));
                case "object_name":
                    return Template("(SELECT name FROM sys_objects WHERE object_id = @__a0)", ps[0]);
                case "schema_name": return ps.Count == 0 ? Str("dbo") : SchemaLookup(ps[0], true);
                case "schema_id": return ps.Count == 0 ? new IntegerLiteral { Value = "1" } : SchemaLookup(ps[0], false);
                case "ident_current":
                    return Template("(SELECT last FROM __tsql_ident WHERE tbl = @__a0)", StoredName(ps[0]));
                case "col_length":
                    return Template("(SELECT max_length FROM sys_columns WHERE object_id = t_objid(@__a0) AND name = @__a1)", StoredName(ps[0]), ps[1]);
                // COLUMNPROPERTY, OBJECTPROPERTY and INDEXPROPERTY always give NULL here, whatever
                // the object and property. SQL Server returns the property's value for an object
                // that exists, and NULL only for an unknown object or property.
                case "columnproperty": case "objectproperty": case "indexproperty": return new NullLiteral { Value = "NULL" };
                case "error_message": case "error_number": case "error_severity": case "error_state": case "error_line": case "error_procedure":
                {
                    string v = "@__" + name;
                    vars.Add(v);
                    return new VariableReference { Name = v };
                }
            }
            if (DatePartFirst.Contains(name) && ps.Count > 0 && !(ps[0] is StringLiteral))
                ps[0] = Str(ps[0] is ColumnReferenceExpression dp ? dp.MultiPartIdentifier.Identifiers.Last().Value : Session.Tsql(ps[0]).Trim().Trim('[', ']'));
            if (TFunctions.Contains(name)) fc.FunctionName = new Identifier { Value = "t_" + name };
            return fc;
        }

        // ---------- generation ----------

        static readonly Regex OffsetFetch = new Regex(@"OFFSET\s+(.+?)\s+ROWS\s+FETCH\s+(?:NEXT|FIRST)\s+(.+?)\s+ROWS\s+ONLY", RegexOptions.Singleline | RegexOptions.IgnoreCase);
        static readonly Regex OffsetOnly = new Regex(@"OFFSET\s+(\S+)\s+ROWS(?!\s+FETCH)", RegexOptions.IgnoreCase);

        public static string Generate(TSqlFragment f)
        {
            var gen = new Sql160ScriptGenerator(new SqlScriptGeneratorOptions { IncludeSemicolons = false });
            gen.GenerateScript(f, out string sql);
            sql = OffsetFetch.Replace(sql, m => "LIMIT " + m.Groups[2].Value + (m.Groups[1].Value == "0" ? "" : " OFFSET " + m.Groups[1].Value));
            sql = OffsetOnly.Replace(sql, m => "LIMIT -1 OFFSET " + m.Groups[1].Value);
            var trimmed = sql.TrimStart();
            if (trimmed.StartsWith("DELETE ", StringComparison.OrdinalIgnoreCase) && !trimmed.StartsWith("DELETE FROM", StringComparison.OrdinalIgnoreCase) && f is DeleteStatement)
                sql = trimmed = "DELETE FROM " + trimmed.Substring(7);
            if (trimmed.StartsWith("WITH ", StringComparison.OrdinalIgnoreCase) && !trimmed.StartsWith("WITH RECURSIVE", StringComparison.OrdinalIgnoreCase))
                sql = "WITH RECURSIVE " + trimmed.Substring(5);
            return sql;
        }
    }
}
