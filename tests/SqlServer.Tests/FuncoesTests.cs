// Tests of the SQL Server stand-in on what 014's customer APIs and the Fusion routine send: a user scalar function
// called by Entity Framework ([dbo].[FUN_EmailCliente](...), whose body joins rows FOR XML PATH('')), and a
// FOR XML PATH('') subquery of TOP 3 in a query's select list; and on the bodies of 001's functions and of those the
// agrochemical feeds read in a FROM, and table variables.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Xunit;

namespace SqlServer.Tests
{
    /// <summary>
    /// Runs against one shared stub through the class fixture, while xUnit calls this constructor
    /// again before every test. The IF guards make each later pass a no-op, so the Funcoes
    /// database, its two seeded tables and FUN_EmailCliente are built once and keep their rows
    /// between tests.
    /// </summary>
    public sealed class FuncoesTests : IClassFixture<SqlServerStub>
    {
        readonly SqlServerStub stub;

        public FuncoesTests(SqlServerStub stub)
        {
            this.stub = stub;
            // Connects without a database name because Funcoes may not exist yet; the reconnect
            // below can only name it once this batch has created it.
            using (var c = new SqlConnection(stub.ConnectionString()))
            {
                c.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'Funcoes') CREATE DATABASE Funcoes", c).ExecuteNonQuery();
            }
            using (var c = Open())
            {
                new SqlCommand("IF OBJECT_ID('TAB_Clientes') IS NULL BEGIN " +
                    "CREATE TABLE TAB_Clientes (Cod int PRIMARY KEY, Descricao varchar(50)); " +
                    "CREATE TABLE TAB_ClientesEmail (Cod int IDENTITY PRIMARY KEY, CodClientes int, Tipo int, Email varchar(100)); " +
                    "INSERT INTO TAB_Clientes VALUES (1, 'Fazenda'), (2, 'Sitio'); " +
                    "INSERT INTO TAB_ClientesEmail (CodClientes, Tipo, Email) VALUES (1, 2, 'nf@a.test'), (1, 1, 'geral@a.test'), (1, 2, NULL), (1, 2, 'r&d@a.test'), (1, 2, 'x@a.test') END", c).ExecuteNonQuery();
                // CREATE FUNCTION must be alone in its batch, so it goes through EXEC with every
                // quote doubled. In the body, ';' + NULL is NULL and FOR XML PATH('') leaves that
                // row out. STUFF then cuts the leading ';', and isnull turns the NULL of an empty
                // set into ''.
                new SqlCommand("IF OBJECT_ID('FUN_EmailCliente') IS NULL EXEC('CREATE function [dbo].[FUN_EmailCliente](@CodClientes int, @Tipo int) returns varchar(max) as begin " +
                    "return isnull(stuff((select '';'' + Email from TAB_ClientesEmail where CodClientes = @CodClientes and Tipo = @Tipo for xml path('''')), 1, 1, ''''), '''') end')", c).ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Hands back an open connection to Funcoes; the caller owns it and disposes it through its
        /// using block.
        /// </summary>
        SqlConnection Open()
        {
            var c = new SqlConnection(stub.ConnectionString("Funcoes"));
            c.Open();
            return c;
        }

        [Fact]
        public void UserFunctionCalledPerRowJoinsTheRowsItSelects()
        {
            using (var c = Open())
            using (var cmd = new SqlCommand("SELECT [Extent1].[Cod] AS [Cod], [dbo].[FUN_EmailCliente]([Extent1].[Cod], 2) AS [C1] FROM [dbo].[TAB_Clientes] AS [Extent1] ORDER BY [Extent1].[Cod]", c))
            using (var r = cmd.ExecuteReader())
            {
                Assert.True(r.Read());
                // Client 1's Tipo 2 rows, in identity order, are nf, NULL, r&d and x. The NULL one
                // drops out, and FOR XML PATH writes '&' as '&amp;' because the result is read as
                // text, not as typed XML.
                Assert.Equal("nf@a.test;r&amp;d@a.test;x@a.test", r.GetString(1));
                Assert.True(r.Read());
                // Client 2 has no rows, so the subquery gives NULL and the function's isnull turns
                // it into an empty string rather than DBNull.
                Assert.Equal("", r.GetString(1));
                Assert.False(r.Read());
            }
        }

        [Fact]
        public void ForXmlPathOfTopThreeGivesNullWhenNoRow()
        {
            // Unlike the function, this subquery has no STUFF or ISNULL around it. The separator
            // stays after each address, and an empty set comes back as NULL.
            using (var c = Open())
            using (var cmd = new SqlCommand("SELECT cli.Cod, (SELECT TOP 3 clie.Email + ', ' FROM TAB_ClientesEmail clie WHERE clie.CodClientes = cli.Cod ORDER BY clie.Cod FOR XML PATH('')) AS Email " +
                                            "FROM TAB_Clientes cli ORDER BY cli.Cod", c))
            using (var r = cmd.ExecuteReader())
            {
                Assert.True(r.Read());
                // TOP 3 by Cod takes rows 1, 2 and 3 (nf, geral and the NULL one). NULL + ', ' is
                // NULL and is dropped, so only two addresses appear, each followed by its
                // separator.
                Assert.Equal("nf@a.test, geral@a.test, ", r.GetString(1));
                Assert.True(r.Read());
                // Client 2 has no email rows, so the column is DBNull here, where FUN_EmailCliente
                // gave ''.
                Assert.True(r.IsDBNull(1));
            }
        }

        static void Exec(SqlConnection c, string sql) { using (var cmd = new SqlCommand(sql, c)) cmd.ExecuteNonQuery(); }

        /// <summary>001's CREATE FUNCTION statements (Scripts_ERP/SQLsNewDataBase.vb), as the ERP's database job sends them.</summary>
        static List<string> ErpFunctions()
        {
            // Rebuilds each SQL statement from the VB script's string assignments: a line with
            // 'strSQL =' starts a new entry and a line with 'strSQL &=' appends to the latest one.
            var list = new List<string>();
            foreach (var l in PdvScriptsTests.LogicalLines(Path.Combine(PdvScriptsTests.ScriptsFolder(), "..", "Scripts_ERP", "SQLsNewDataBase.vb")))
            {
                var m = Regex.Match(l, @"^strSQL\s*(&?=)\s*(.*)$");
                if (!m.Success) continue;
                string v = PdvScriptsTests.Evaluate(m.Groups[2].Value, "");
                if (m.Groups[1].Value == "=") list.Add(v); else list[list.Count - 1] += v;
            }
            // Keeps only the statements that start, after leading whitespace and in any case, with
            // CREATE function. Each one is sent later as its own batch.
            return list.Where(f => f.TrimStart().StartsWith("CREATE function", StringComparison.OrdinalIgnoreCase)).ToList();
        }

        /// <summary>
        /// Returns only the last column of each row. A query can therefore select a key first to
        /// make its ORDER BY readable while the assertion compares just the final value, boxed as
        /// the reader gives it (int, string or DBNull).
        /// </summary>
        static object[] Column(SqlConnection c, string sql)
        {
            var values = new List<object>();
            using (var cmd = new SqlCommand(sql, c))
            using (var r = cmd.ExecuteReader())
                while (r.Read()) values.Add(r.GetValue(r.FieldCount - 1));
            return values.ToArray();
        }

        [Fact]
        public void FunctionsOf001RunTheirStatementsPerCallAndFillTheirTable()
        {
            using (var c = Open())
            {
                // Groups form the chain 1→2→3 plus a separate root 4, so asking for group 1 must
                // leave 4 out. Document 1 is 'P' with accounts 10/11 and document 2 is 'R' with
                // 20/21, so the expected per-row results are 10 and 21.
                Exec(c, "CREATE TABLE TAB_ProdutosGrupos (Cod int PRIMARY KEY, CodGrupoPai int); " +
                        "CREATE TABLE TAB_FinanceiroTipoDocumentos (Cod int PRIMARY KEY, TipoLancamento varchar(1), Tipo1 varchar(1), CodPlanoContas1 int, CodPlanoContas1CP int); " +
                        "INSERT INTO TAB_ProdutosGrupos VALUES (1, NULL), (2, 1), (3, 2), (4, NULL); " +
                        "INSERT INTO TAB_FinanceiroTipoDocumentos VALUES (1, 'P', 'D', 10, 11), (2, 'R', 'D', 20, 21)");
                // Only these two functions are taken from the script. Exec sends each as a
                // separate batch, as CREATE FUNCTION requires.
                foreach (var f in ErpFunctions().Where(f => f.Contains("FUN_GruposFilhos") || f.Contains("FUN_PegaContaTipoDoc"))) Exec(c, f);
                // the group and its descendants, each tagged with the group asked for
                Assert.Equal(new object[] { 1, 2, 3 }, Column(c, "SELECT codGrupoPai, cod FROM dbo.FUN_GruposFilhos(1) g ORDER BY cod"));
                // With the columns swapped, the last one is codGrupoPai, and it reads 1 for group
                // 1, for its child 2 and for its grandchild 3.
                Assert.Equal(new object[] { 1, 1, 1 }, Column(c, "SELECT cod, codGrupoPai FROM dbo.FUN_GruposFilhos(1) ORDER BY cod"));
                // run per row: 'P' gives the debit account, else the credit one; no document gives NULL
                Assert.Equal(new object[] { 10, 21 }, Column(c, "SELECT Cod, dbo.FUN_PegaContaTipoDoc(Cod) FROM TAB_FinanceiroTipoDocumentos ORDER BY Cod"));
                Assert.Equal(new object[] { DBNull.Value }, Column(c, "SELECT dbo.FUN_PegaContaTipoDoc(99)"));
            }
        }

        [Fact]
        public void TableFunctionsReadInAFromRunOverTheirArguments()
        {
            using (var c = Open())
            {
                // Trace for '15,2,7': the comma at 3 yields 15 and leaves '2,7'; the comma at 2
                // yields 2 and leaves '7'. With no comma left, @Pos becomes LEN+1 = 2, which
                // yields 7 and leaves ''. A NULL text makes LEN(...) > 0 unknown, so the loop
                // never runs and the table stays empty.
                Exec(c, "CREATE FUNCTION dbo.FUN_SplitString(@Texto varchar(max), @Separador varchar(1)) RETURNS @Itens TABLE (Cod int) AS BEGIN " +
                        "DECLARE @Pos int " +
                        "WHILE LEN(@Texto) > 0 BEGIN " +
                        "  SET @Pos = CHARINDEX(@Separador, @Texto) " +
                        "  IF @Pos = 0 SET @Pos = LEN(@Texto) + 1 " +
                        "  INSERT INTO @Itens VALUES (CONVERT(int, LEFT(@Texto, @Pos - 1))) " +
                        "  SET @Texto = SUBSTRING(@Texto, @Pos + 1, LEN(@Texto)) " +
                        "END RETURN END");
                Exec(c, "CREATE FUNCTION dbo.FUN_EmailsTipo(@Tipo int) RETURNS TABLE AS RETURN (SELECT CodClientes, Email FROM TAB_ClientesEmail WHERE Tipo = @Tipo)");
                // ImplantaHelper's companies of an integration: the listed ones, else every one
                string empresas = "DECLARE @EmpresasIntegracao NVARCHAR(MAX); SET @EmpresasIntegracao = {0}; " +
                                  "WITH CTE_EmpresasIntegracao AS (SELECT Cod AS CodEmpresas FROM TAB_Clientes WHERE @EmpresasIntegracao IS NULL " +
                                  "UNION ALL SELECT Cod AS CodEmpresas FROM dbo.FUN_SplitString(@EmpresasIntegracao, ',')) SELECT CodEmpresas FROM CTE_EmpresasIntegracao ORDER BY 1";
                // The split rows come out in ORDER BY order (2, 7, 15) and are not checked against
                // TAB_Clientes, so ids that match no client still come through.
                Assert.Equal(new object[] { 2, 7, 15 }, Column(c, string.Format(empresas, "'15,2,7'")));
                // With NULL, the first branch gives every client and the split adds no rows,
                // leaving clients 1 and 2.
                Assert.Equal(new object[] { 1, 2 }, Column(c, string.Format(empresas, "NULL")));
                // Only one email row has Tipo 1, so the join returns client 1's geral address.
                Assert.Equal(new object[] { "geral@a.test" }, Column(c, "SELECT cli.Cod, e.Email FROM dbo.FUN_EmailsTipo(1) e JOIN TAB_Clientes cli ON cli.Cod = e.CodClientes"));
                // 001's function of the schema corteva, as Corteva's clients join it
                Exec(c, "CREATE SCHEMA corteva");
                // There are three companies and the configuration lists '3,1', so the join must
                // keep 1 and 3 and leave out 2.
                Exec(c, "CREATE TABLE TAB_Empresas (Cod int PRIMARY KEY); CREATE TABLE TAB_ConfiguradorGeral (Cod int PRIMARY KEY, EmpresasIntegracaoCorteva varchar(max)); " +
                        "INSERT INTO TAB_Empresas VALUES (1), (2), (3); INSERT INTO TAB_ConfiguradorGeral VALUES (1, '3,1')");
                // Single throws unless the script holds exactly one statement naming this corteva
                // function.
                Exec(c, ErpFunctions().Single(f => f.Contains("[corteva].[FUN_EmpresasIntegracaoCorteva]")));
                Assert.Equal(new object[] { 1, 3 }, Column(c, "SELECT emp.Cod FROM TAB_Empresas emp INNER JOIN corteva.FUN_EmpresasIntegracaoCorteva() AS corteva ON emp.Cod = corteva.Cod ORDER BY emp.Cod"));
            }
        }

        [Fact]
        public void TableVariableIsWrittenAndReadAsATableUntilItsBatchEnds()
        {
            using (var c = Open())
            {
                // @t first gets Id 1/Cod 1 and Id 2/Cod 2, both with Nome 'x' from the default.
                // The update names Id 1 'Fazenda', and the delete removes Cod 2. The new Cod 3
                // then takes Id 3 with 'x', so the Nome column reads Fazenda, x.
                Assert.Equal(new object[] { "Fazenda", "x" }, Column(c,
                    "DECLARE @t TABLE (Id int IDENTITY(1,1) PRIMARY KEY, Cod int, Nome varchar(20) DEFAULT 'x'); " +
                    "INSERT INTO @t (Cod) SELECT Cod FROM TAB_Clientes; " +
                    "UPDATE @t SET Nome = cli.Descricao FROM @t t JOIN TAB_Clientes cli ON cli.Cod = t.Cod WHERE t.Cod = 1; " +
                    "DELETE FROM @t WHERE Cod = 2; " +
                    "INSERT @t (Cod) VALUES (3); " +
                    "SELECT t.Id, t.Cod, t.Nome FROM @t t ORDER BY t.Id"));
                // A second command is a new batch, so @t is no longer declared and the server
                // raises 1087.
                Assert.Equal(1087, Assert.Throws<SqlException>(() => Column(c, "SELECT * FROM @t")).Number);
            }
        }

        [Fact]
        public void UnknownUserFunctionIsRefused()
        {
            // Calling a function the database does not hold is refused with error 4121 instead of
            // returning a value.
            using (var c = Open())
                Assert.Equal(4121, Assert.Throws<SqlException>(() => new SqlCommand("SELECT dbo.FUN_Inexistente(1)", c).ExecuteScalar()).Number);
        }
    }
}
