// Tests of the SQL Server stand-in on the T-SQL forms of 014's inventory, Auryn and Implanta queries: OUTER and CROSS
// APPLY over a correlated subquery of one row per outer row, and of several (Entity Framework's lists read per row),
// and a date variable declared and set before a CTE query.
using System;
using System.Data.SqlClient;
using Xunit;

namespace SqlServer.Tests
{
    /// <summary>
    /// xUnit builds one SqlServerStub for the whole class but a new ApplyTests for every test. The
    /// constructor therefore runs before each test, and its guards make the setup take effect only
    /// once.
    /// </summary>
    public sealed class ApplyTests : IClassFixture<SqlServerStub>
    {
        readonly SqlServerStub stub;

        public ApplyTests(SqlServerStub stub)
        {
            this.stub = stub;
            // This connection names no database, so it can create Apply before any connection to
            // Apply is opened.
            using (var c = new SqlConnection(stub.ConnectionString()))
            {
                c.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'Apply') CREATE DATABASE Apply", c).ExecuteNonQuery();
            }
            // Tables and rows are created only while TAB_Kardex is missing, and the whole batch
            // sits inside BEGIN…END so later runs insert nothing a second time. Product 1 has
            // kardex 1 to 3, all in January (kardex 3 at 10:00 on the 31st). Product 2 has only
            // kardex 4, in February. Only product 1 has a type 1 price.
            using (var c = Open())
                new SqlCommand("IF OBJECT_ID('TAB_Kardex') IS NULL BEGIN " +
                    "CREATE TABLE TAB_Prod (Cod int PRIMARY KEY, Descricao varchar(50)); " +
                    "CREATE TABLE TAB_Kardex (Cod int PRIMARY KEY, CodProdutos int, Data datetime, CustoMedio decimal(12,4), EstoqueAtual decimal(12,3)); " +
                    "CREATE TABLE TAB_Precos (CodProdutos int, Tipo int, Preco money); " +
                    "INSERT INTO TAB_Prod VALUES (1, 'Arroz'), (2, 'Feijao'); " +
                    "INSERT INTO TAB_Kardex VALUES (1, 1, '2024-01-10', 2.5, 10), (2, 1, '2024-01-31', 3.0, 8), (3, 1, '2024-01-31 10:00', 4.0, 5), (4, 2, '2024-02-05', 9, 1); " +
                    "INSERT INTO TAB_Precos VALUES (1, 1, 7.5), (1, 2, 6), (2, 2, 11) END", c).ExecuteNonQuery();
        }

        /// <summary>
        /// Returns an open connection to Apply, which the caller disposes.
        /// </summary>
        SqlConnection Open()
        {
            var c = new SqlConnection(stub.ConnectionString("Apply"));
            c.Open();
            return c;
        }

        [Fact]
        public void OuterApplyTopOneGivesEachRowItsNewestMatchOrNulls()
        {
            // For product 1, the first apply picks kardex 3, the highest Cod before February,
            // giving cost 4.0 and batch 3. Its inner subquery takes kardex 1, the highest Cod on
            // or before 20 Jan, for a stock of 10. Product 2's only kardex is in February and it
            // has no type 1 price, so all its applied columns are null and ISNULL turns the cost
            // into 0.
            using (var c = Open())
            using (var cmd = new SqlCommand(
                "select prod.Cod, isnull(ult.CustoMedio, 0) as Custo, ult.Estoque, prc.Preco, ult.Lote " +
                "from TAB_Prod prod " +
                "outer apply (select top(1) k.CustoMedio, k.Cod as Lote, convert(decimal(20, 6), isnull((select top(1) k2.EstoqueAtual from TAB_Kardex k2 " +
                "             where k2.CodProdutos = k.CodProdutos and k2.Data <= '2024-01-20' order by k2.Cod desc), 0)) as Estoque " +
                "             from TAB_Kardex k where k.CodProdutos = prod.Cod and k.Data < '2024-02-01' order by k.Cod desc, k.Data desc) ult " +
                "outer apply (select top 1 p.Preco from TAB_Precos p where p.CodProdutos = prod.Cod and p.Tipo = 1) prc " +
                "where isnull(ult.Estoque, 0) + 1 > 0 order by prod.Cod", c))
            using (var r = cmd.ExecuteReader())
            {
                Assert.True(r.Read());
                Assert.Equal(1, r.GetInt32(0));
                Assert.Equal(4.0m, r.GetDecimal(1));
                Assert.Equal(10m, r.GetDecimal(2));
                Assert.Equal(7.5m, r.GetDecimal(3));
                Assert.Equal(3, r.GetInt32(4));
                Assert.True(r.Read());
                Assert.Equal(2, r.GetInt32(0));
                Assert.Equal(0m, r.GetDecimal(1));
                Assert.True(r.IsDBNull(2));
                Assert.True(r.IsDBNull(3));
                Assert.False(r.Read());
            }
        }

        [Fact]
        public void ApplyOverASubqueryOfOneRowPerOuterRowRuns()
        {
            using (var c = Open())
            {
                // Implanta's forms: totals (aggregates), the outer row's own table matched on its key, no FROM (over a
                // date that ISNULL(date, '') = '' finds missing)
                using (var cmd = new SqlCommand(
                    "select prod.Cod, tot.Estoque, nome.Descricao, dt.Dobro, dt.Situacao from TAB_Prod prod " +
                    "outer apply (select sum(k.EstoqueAtual) as Estoque, max(k.Data) as Ultima from TAB_Kardex k where k.CodProdutos = prod.Cod and k.Data < '2024-02-01') as tot " +
                    "outer apply (select p2.Descricao from TAB_Prod as p2 where prod.Cod = p2.Cod) as nome " +
                    "outer apply (select prod.Cod * 2 as Dobro, case when isnull(tot.Ultima, '') = '' then 'sem movimento' else 'com movimento' end as Situacao) as dt " +
                    "where nome.Descricao is not null order by dt.Dobro", c))
                using (var r = cmd.ExecuteReader())
                {
                    Assert.True(r.Read());
                    // Product 1 sums 10 + 8 + 5 = 23. An aggregate without GROUP BY still returns
                    // one row over no input, so product 2 keeps its outer row with a null sum and
                    // a null last date. ISNULL(…, '') = '' then reports that as "sem movimento".
                    Assert.Equal(new object[] { 1, 23m, "Arroz", 2, "com movimento" }, new[] { r.GetValue(0), r.GetValue(1), r.GetValue(2), r.GetValue(3), r.GetValue(4) });
                    Assert.True(r.Read());
                    Assert.Equal(new object[] { 2, DBNull.Value, "Feijao", 4, "sem movimento" }, new[] { r.GetValue(0), r.GetValue(1), r.GetValue(2), r.GetValue(3), r.GetValue(4) });
                    Assert.False(r.Read());
                }
                // CROSS APPLY keeps only the outer rows its subquery gives a row for: kardex 3 exists, kardex 6 does not
                using (var cmd = new SqlCommand("select prod.Cod, k.Data from TAB_Prod prod cross apply (select k.Data from TAB_Kardex k where k.Cod = prod.Cod * 3) k", c))
                using (var r = cmd.ExecuteReader())
                {
                    Assert.True(r.Read());
                    Assert.Equal(1, r.GetInt32(0));
                    // Product 1 maps to kardex 3, dated 31 Jan at 10:00. Product 2 would need
                    // kardex 6, so its row is dropped.
                    Assert.Equal(new DateTime(2024, 1, 31, 10, 0, 0), r.GetDateTime(1));
                    Assert.False(r.Read());
                }
            }
        }

        /// <summary>
        /// Reads every row into an object array; a SQL NULL arrives as DBNull.Value, as the
        /// expected arrays below show.
        /// </summary>
        static object[][] Rows(SqlConnection c, string sql)
        {
            var rows = new System.Collections.Generic.List<object[]>();
            using (var cmd = new SqlCommand(sql, c))
            using (var r = cmd.ExecuteReader())
                while (r.Read()) { var row = new object[r.FieldCount]; r.GetValues(row); rows.Add(row); }
            return rows.ToArray();
        }

        [Fact]
        public void ApplyOverASubqueryOfSeveralRowsPerOuterRowGivesEachOuterRowItsRows()
        {
            // Under 10, only product 1's prices of types 1 and 2 qualify, so product 1 gets two
            // rows and product 2, priced 11, gets one row of nulls. In the CROSS APPLY, product 1
            // needs a price above 6.5 and only 7.5 passes; product 2 would need more than 13, and
            // its 11 fails.
            using (var c = Open())
            {
                // Entity Framework's list read per row (the sell-out report's salespersons per client): a DISTINCT subquery
                // correlated by equalities, OUTER APPLY keeping the outer row that gets none
                Assert.Equal(new[] { new object[] { 1, 1 }, new object[] { 1, 2 }, new object[] { 2, DBNull.Value } }, Rows(c,
                    "SELECT [Extent1].[Cod] AS [Cod], [Distinct1].[Tipo] AS [Tipo] FROM [dbo].[TAB_Prod] AS [Extent1] " +
                    "OUTER APPLY (SELECT DISTINCT [Extent2].[Tipo] AS [Tipo] FROM [dbo].[TAB_Precos] AS [Extent2] " +
                    "WHERE ([Extent2].[Preco] < 10) AND ([Extent1].[Cod] = [Extent2].[CodProdutos])) AS [Distinct1] ORDER BY [Cod], [Tipo]"));
                // CROSS APPLY keeps the outer rows that get some; another predicate on the outer row reads each inner row
                Assert.Equal(new[] { new object[] { 1, 7.5m } }, Rows(c,
                    "select prod.Cod, x.Preco from TAB_Prod prod cross apply (select p.Preco from TAB_Precos p where p.CodProdutos = prod.Cod and p.Preco > prod.Cod * 6.5) x"));
                // TOP (2) can give product 1 two rows here, and this form is expected to be
                // refused with an SqlException instead of being run.
                var e = Assert.Throws<SqlException>(() => Rows(c, "select prod.Cod, x.Preco from TAB_Prod prod outer apply (select top (2) p.Preco from TAB_Precos p where p.CodProdutos = prod.Cod order by p.Preco) x"));
                Assert.Contains("at most one row per outer row", e.Message);
            }
        }

        [Fact]
        public void NestedDerivedTablesOfOneAliasTypeEachColumnFromItsOwnTable()
        {
            // Both derived tables are named inv, so the outer sum must read the middle table's
            // Estoque and the CASE must read the inner table's Individual. Product 1's stocks of
            // 10, 8 and 5 are all positive, so the sum is 23, returned as a decimal.
            using (var c = Open())
            using (var cmd = new SqlCommand(
                "select sum(inv.Estoque) as Estoque from (select case when inv.Individual > 0 then inv.Individual else 0 end as Estoque " +
                "from (select isnull(k.EstoqueAtual, 0) as Individual from TAB_Kardex k where k.CodProdutos = 1) inv) inv", c))
                Assert.Equal(23m, Assert.IsType<decimal>(cmd.ExecuteScalar()));
        }

        [Fact]
        public void DeclaredDateSetByStyle103FiltersTheCteQueryThatFollows()
        {
            // Style 103 reads day/month/year, so the text means 31 January 2024, and storing it in
            // a date variable drops any time. The semicolon before WITH ends the SET statement,
            // which T-SQL requires before a CTE.
            using (var c = Open())
            using (var cmd = new SqlCommand(
                " declare @DataInventario date \r\n set @DataInventario = CONVERT(datetime, '31/01/2024', 103) \r\n" +
                "; with ctePreco as ( Select pr.CodProdutos, pr.Preco from TAB_Precos pr where pr.Tipo = 2 )\r\n" +
                "select k.Cod, cte.Preco from TAB_Kardex k join ctePreco cte on cte.CodProdutos = k.CodProdutos where k.Data <= @DataInventario order by k.Cod", c))
            using (var r = cmd.ExecuteReader())
            {
                // Kardex 1 and 2 fall on or before 31 Jan 00:00; kardex 3, at 10:00 that day, and
                // kardex 4, in February, do not. Both joined rows belong to product 1, whose type
                // 2 price is 6.
                Assert.True(r.Read());
                Assert.Equal(1, r.GetInt32(0));
                Assert.Equal(6m, r.GetDecimal(1));
                Assert.True(r.Read());
                Assert.Equal(2, r.GetInt32(0));
                Assert.False(r.Read());
            }
        }
    }
}
