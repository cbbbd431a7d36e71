// Stand-in for SQL Server: table variables (DECLARE @t TABLE (...), then read and written as a table) and the bodies
// of user functions: a scalar function's statements over its call's arguments, and a table-valued function (inline,
// RETURNS TABLE AS RETURN (select), or multi-statement, filling its RETURNS @t TABLE) read in a FROM.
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
        /// <summary>The type of a table variable, whose Value is the name of the table that holds its rows.</summary>
        static readonly SqlType TableType = new SqlType("table");

        object returnValue = DBNull.Value;
        int nestLevel;
        // the tables of the table-valued function calls of the statements running, dropped after each statement
        readonly List<string> callTables = new List<string>();
        // tables that a statement still read when they were to be dropped (a function run per row)
        readonly List<string> pendingDrops = new List<string>();

        /// <summary>Runs a statement with its table variables and table-valued function calls bound to their tables;
        /// a RETURN's value is kept for the function that runs it.</summary>
        Flow ExecuteBound(TSqlStatement st, IOutput output, bool inTry)
        {
            if (st is DeclareTableVariableStatement dt) { DeclareTable(dt.Body); return Flow.Normal; }
            int mark = callTables.Count;
            try
            {
                BindTables(st);
                if (st is ReturnStatement rs && rs.Expression != null) returnValue = Eval(rs.Expression);
                return Execute(st, output, inTry);
            }
            finally
            {
                foreach (var t in callTables.Skip(mark).ToList()) DropWorkTable(t);
                callTables.RemoveRange(mark, callTables.Count - mark);
            }
        }

        /// <summary>The table of the table variable of that name.</summary>
        public string TableVariable(string name)
        {
            if (variables.TryGetValue(name, out var v) && v.Type == TableType) return (string)v.Value;
            throw new TsqlException(1087, "Must declare the table variable \"" + name + "\".", 15, true);
        }

        /// <summary>A table variable is a table of this session with a name of its own, made when it is declared (once,
        /// also in a loop) and dropped when its batch or function ends.</summary>
        void DeclareTable(DeclareTableVariableBody body)
        {
            string name = body.VariableName.Value;
            if (variables.TryGetValue(name, out var v) && v.Type == TableType) return;
            string table = "#" + name.TrimStart('@') + "_" + Guid.NewGuid().ToString("N").Substring(0, 12);
            CreateTable(new CreateTableStatement { SchemaObjectName = OneName(table), Definition = body.Definition });
            variables[name] = new Variable { Type = TableType, Value = table };
        }

        void DropTableVariables(Dictionary<string, Variable> scope, string keep)
        {
            foreach (var v in scope.Values.Where(v => v.Type == TableType && !Equals(v.Value, keep)).ToList()) DropWorkTable((string)v.Value);
            foreach (var t in pendingDrops.ToList()) { pendingDrops.Remove(t); DropWorkTable(t); }
        }

        void DropWorkTable(string table)
        {
            try
            {
                if (Catalog.Get(Conn(), table) != null) Catalog.Drop(Conn(), table);
                tempTables.Remove((Database, table));
            }
            catch (SqliteException) { if (!pendingDrops.Contains(table)) pendingDrops.Add(table); }
        }

        void BindTables(TSqlStatement st)
        {
            switch (st)
            {
                // their statements are bound as they run; a module's or view's body when it is called
                case BeginEndBlockStatement _: case TryCatchStatement _: case ViewStatementBody _: case ProcedureStatementBodyBase _: case TriggerStatementBody _:
                    return;
                case IfStatement ifs: Translator.Rewrite(ifs.Predicate, BindTable); return;
                case WhileStatement ws: Translator.Rewrite(ws.Predicate, BindTable); return;
            }
            Translator.Rewrite(st, BindTable);
        }

        /// <summary>@t in a FROM, JOIN or DML target becomes its table; a user table-valued function read in a FROM, the
        /// table its call fills (its arguments are constants or variables, evaluated first).</summary>
        TSqlFragment BindTable(TSqlFragment node)
        {
            if (node is VariableTableReference vt)
                return new NamedTableReference { SchemaObject = OneName(TableVariable(vt.Variable.Name)), Alias = vt.Alias };
            if (!(node is SchemaObjectFunctionTableReference sf) || !(Function(Stored(sf.SchemaObject)) is FunctionStatementBody fn)) return node;
            if (sf.Parameters.Any(p => Translator.Descendants(p).OfType<ColumnReferenceExpression>().Any()))
                throw new TsqlException(40000, "The SQL Server stand-in runs a table-valued function in a FROM only over constants and variables.");
            string table = (string)RunFunction(fn, sf.Parameters.Select(Eval).ToList());
            callTables.Add(table);
            return new NamedTableReference { SchemaObject = OneName(table), Alias = sf.Alias ?? new Identifier { Value = fn.Name.BaseIdentifier.Value, QuoteType = QuoteType.SquareBracket } };
        }

        FunctionStatementBody Function(string name)
        {
            var def = Catalog.Scalar(Conn(), "SELECT definition FROM __tsql_modules WHERE type = 'FN' AND name = " + Catalog.Lit(name)) as string;
            return def == null ? null : new TSql160Parser(true).Parse(new StringReader(def), out _) is TSqlScript sc
                ? sc.Batches.SelectMany(b => b.Statements).OfType<FunctionStatementBody>().FirstOrDefault() : null;
        }

        /// <summary>A scalar function's body run for one call (t_udf, per row of the query that calls it).</summary>
        public object CallScalarFunction(string name, object[] args)
        {
            var fn = Function(name) ?? throw new TsqlException(4121, "Cannot find either column \"dbo\" or the user-defined function or aggregate \"dbo." + name + "\", or the name is ambiguous.");
            try { return RunFunction(fn, args); }
            catch (SqliteException e) { throw MapError(e); }
        }

        /// <summary>Runs a function's body over its arguments in a scope of its own: a scalar function gives its RETURN's
        /// value in its type; a table-valued one, the name of the table that holds its rows.</summary>
        object RunFunction(FunctionStatementBody fn, IList<object> args)
        {
            string name = fn.Name.BaseIdentifier.Value;
            if (args.Count != fn.Parameters.Count)
                throw new TsqlException(313, "An insufficient number of arguments were supplied for the procedure or function " + name + ".");
            if (nestLevel >= 32) throw new TsqlException(217, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).");
            var saved = variables;
            long savedRows = rowCount;
            string result = null;
            variables = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
            nestLevel++;
            try
            {
                for (int i = 0; i < args.Count; i++)
                {
                    var t = SqlType.Parse(Translator.TypeText(fn.Parameters[i].DataType)) ?? SqlType.NVarChar(4000);
                    variables[fn.Parameters[i].VariableName.Value] = new Variable { Type = t, Value = Coerce(args[i] ?? DBNull.Value, t) };
                }
                var quiet = new NoOutput();
                switch (fn.ReturnType)
                {
                    case SelectFunctionReturnType inline:
                        result = "#" + name + "_" + Guid.NewGuid().ToString("N").Substring(0, 12);
                        while (inline.SelectStatement.QueryExpression is QueryParenthesisExpression qp) inline.SelectStatement.QueryExpression = qp.QueryExpression;
                        BindTables(inline.SelectStatement);
                        inline.SelectStatement.Into = OneName(result);
                        SelectInto(inline.SelectStatement, quiet);
                        return result;
                    case TableValuedFunctionReturnType multi:
                        DeclareTable(multi.DeclareTableVariableBody);
                        result = TableVariable(multi.DeclareTableVariableBody.VariableName.Value);
                        RunList(fn.StatementList.Statements, quiet, true);
                        return result;
                    case ScalarFunctionReturnType scalar:
                        returnValue = DBNull.Value;
                        if (RunList(fn.StatementList.Statements, quiet, true) != Flow.Return)
                            throw new TsqlException(455, "The last statement included within a function must be a return statement.");
                        var rt = SqlType.Parse(Translator.TypeText(scalar.DataType)) ?? SqlType.NVarChar(4000);
                        return Coerce(returnValue, rt);
                }
                throw new TsqlException(40000, "The SQL Server stand-in does not run the function '" + name + "'.");
            }
            catch
            {
                if (result != null) DropWorkTable(result);
                throw;
            }
            finally
            {
                DropTableVariables(variables, result);
                variables = saved;
                rowCount = savedRows;
                nestLevel--;
            }
        }

        /// <summary>A function's statements send nothing to the client.</summary>
        sealed class NoOutput : IOutput
        {
            public void ResultSet(List<ResultColumn> columns, List<object[]> rows) { }
            public void Done(long count, bool hasCount, ushort curCmd = 0xC1) { }
            public void Error(TsqlException error) { }
            public void Info(string text, int number = 0) { }
            public void EnvDatabase(string newDb, string oldDb) { }
            public void EnvTransaction(byte type, byte[] newValue, byte[] oldValue) { }
        }
    }
}
