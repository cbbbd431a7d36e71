// Tests of the SQL Server stand-in through the framework's System.Data.SqlClient, as the programs reach it.
using System;
using System.Data;
using System.Data.SqlClient;
using Xunit;

namespace SqlServer.Tests
{
    /// <summary>
    /// The constructor runs once per test and creates PDV only when sys.databases lacks it, so
    /// every test works in the same database. For that reason each test creates tables with its own
    /// names: a second CREATE TABLE with the same name fails with 2714.
    /// </summary>
    public sealed class StandInTests : IClassFixture<SqlServerStub>
    {
        readonly SqlServerStub stub;

        public StandInTests(SqlServerStub stub)
        {
            this.stub = stub;
            using (var c = new SqlConnection(stub.ConnectionString()))
            {
                c.Open();
                var cmd = new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'PDV') CREATE DATABASE PDV", c);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Returns an already opened connection to PDV; the caller owns and disposes it.
        /// </summary>
        SqlConnection Open()
        {
            var c = new SqlConnection(stub.ConnectionString("PDV"));
            c.Open();
            return c;
        }

        /// <summary>
        /// Returns the affected-row count. While a connection has a local transaction open,
        /// SqlClient requires that transaction on each of its commands, so callers pass it through
        /// t.
        /// </summary>
        static int Exec(SqlConnection c, string sql, SqlTransaction t = null)
        {
            using (var cmd = new SqlCommand(sql, c, t)) return cmd.ExecuteNonQuery();
        }

        [Fact]
        public void CreatedTableReadsBackWithItsDeclaredTypes()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE [dbo].[TAB_Produtos]([Cod] [int] NOT NULL, [Descricao] [varchar](50) NULL, [Preco] [money] NULL, " +
                        "[Peso] [decimal](10, 3) NULL, [Ativo] [bit] NULL, [Data] [datetime] NULL, " +
                        "CONSTRAINT [PK_TAB_Produtos] PRIMARY KEY CLUSTERED ([Cod] ASC) WITH (PAD_INDEX = OFF) ON [PRIMARY]) ON [PRIMARY]");
                // 'True' goes into the bit column, and style 103 reads '31/01/2024' day first;
                // exactly one row must be reported.
                Assert.Equal(1, Exec(c, "Set dateformat dmy; Insert into TAB_Produtos (Cod, Descricao, Preco, Peso, Ativo, Data) values (1, 'Caf\u00e9', 10.10, 0.3, 'True', convert(datetime, '31/01/2024 10:20:30', 103))"));
                Exec(c, "Insert into TAB_Produtos (Cod, Descricao, Preco, Peso, Ativo, Data) values (2, 'Leite', 0.2, 0.1, 0, NULL)");

                // With `where 1=0` no row comes back, but the reader still reports each column's
                // declared type.
                using (var cmd = new SqlCommand("Set dateformat dmy; Select * from TAB_Produtos where 1=0", c))
                using (var r = cmd.ExecuteReader())
                {
                    Assert.Equal(new[] { "int", "varchar", "money", "decimal", "bit", "datetime" },
                                 new[] { r.GetDataTypeName(0), r.GetDataTypeName(1), r.GetDataTypeName(2), r.GetDataTypeName(3), r.GetDataTypeName(4), r.GetDataTypeName(5) });
                    Assert.False(r.Read());
                }
                // `order by Cod` makes top 1 the Café row. Total is 10.10 + 0.300 = 10.400, which
                // equals 10.4m because decimal equality ignores trailing zeros, and style 103
                // formats Data as dd/mm/yyyy.
                using (var cmd = new SqlCommand("select top 1 Descricao, Preco, Peso, Ativo, Data, isnull(Preco, 0) + Peso as Total, convert(varchar(10), Data, 103) as DataBR from TAB_Produtos order by Cod", c))
                using (var r = cmd.ExecuteReader())
                {
                    Assert.True(r.Read());
                    Assert.Equal("Caf\u00e9", r.GetString(0));
                    Assert.Equal(10.10m, r.GetDecimal(1));
                    Assert.Equal(0.300m, r.GetDecimal(2));
                    Assert.True(r.GetBoolean(3));
                    Assert.Equal(new DateTime(2024, 1, 31, 10, 20, 30), r.GetDateTime(4));
                    Assert.Equal(10.4m, r.GetDecimal(5));
                    Assert.Equal("31/01/2024", r.GetString(6));
                    Assert.False(r.Read());
                }
                // 10.10 + 0.2 = 10.30 over both rows.
                using (var cmd = new SqlCommand("select sum(Preco) from TAB_Produtos", c))
                    Assert.Equal(10.30m, (decimal)cmd.ExecuteScalar());
            }
        }

        [Fact]
        public void ParameterisedQueryBindsTypedParameters()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE TAB_Configuracoes (Cod int NOT NULL PRIMARY KEY, Descricao varchar(max), Valor decimal(12,2), Data datetime)");
                using (var cmd = new SqlCommand("insert into TAB_Configuracoes (Cod, Descricao, Valor, Data) values (@Cod, @Descricao, @Valor, @Data)", c))
                {
                    cmd.Parameters.AddWithValue("@Cod", 7);
                    // 5000 characters is past the 4000 that a sized nvarchar parameter holds, so
                    // the value has to arrive whole into varchar(max).
                    cmd.Parameters.AddWithValue("@Descricao", new string('x', 5000));
                    // Three decimal places going into decimal(12,2) round to 12.35, which is read
                    // back below.
                    cmd.Parameters.AddWithValue("@Valor", 12.345m);
                    cmd.Parameters.AddWithValue("@Data", new DateTime(2023, 5, 6, 7, 8, 9));
                    Assert.Equal(1, cmd.ExecuteNonQuery());
                }
                // a string key compared with the int column, as PegaCampo does
                using (var cmd = new SqlCommand("select Descricao, Valor, Data from TAB_Configuracoes where Cod = @Chave", c))
                {
                    // Like PegaCampo, the key is passed as a string against the int column.
                    cmd.Parameters.AddWithValue("@Chave", "7");
                    using (var r = cmd.ExecuteReader())
                    {
                        Assert.True(r.Read());
                        Assert.Equal(5000, r.GetString(0).Length);
                        Assert.Equal(12.35m, r.GetDecimal(1));
                        Assert.Equal(new DateTime(2023, 5, 6, 7, 8, 9), r.GetDateTime(2));
                    }
                }
            }
        }

        /// <summary>
        /// Types the optional parameter as SqlDbType.Date, so only the DateTime's date part is
        /// sent. A command with parameters goes through sp_executesql, and the date tests rely on
        /// that.
        /// </summary>
        static object Scalar(SqlConnection c, string sql, DateTime? data = null)
        {
            using (var cmd = new SqlCommand(sql, c))
            {
                if (data != null) cmd.Parameters.Add("@Data", SqlDbType.Date).Value = data.Value;
                return cmd.ExecuteScalar();
            }
        }

        [Fact]
        public void DatesReadByStyleAndDateFormatCompareWhateverFormTheyArriveIn()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE TAB_Datas (Cod int, Data datetime, Dia date)");
                // Row 1: style 103 makes Data 5 March 2026, and Dia '16/03/2026' is read under
                // dmy. Row 2 is 16 March 2026 at 10:20:30, with Dia also 16 March.
                Exec(c, "Set dateformat dmy; Insert Into TAB_Datas (Cod, Data, Dia) values (1, convert(datetime,'05/03/2026',103), '16/03/2026')");
                Exec(c, "Set dateformat dmy; Insert Into TAB_Datas (Cod, Data, Dia) select 2, '16/03/2026 10:20:30', convert(date, '16/3/2026')");
                // style 103 is dd/mm/yyyy whatever the session's DATEFORMAT
                Assert.Equal(new DateTime(2026, 3, 5), Scalar(c, "select Data from TAB_Datas where Cod = 1"));
                // Under dmy, '05/03/2026' is 5 March at midnight, which equals row 1's Data
                // exactly.
                Assert.Equal(1, Scalar(c, "Set dateformat dmy; select Cod from TAB_Datas where Data = '05/03/2026'"));
                // Cutting Data to its date drops row 2's 10:20:30, so it matches 16 March.
                Assert.Equal(2, Scalar(c, "Set dateformat dmy; select Cod from TAB_Datas where convert(date, Data) = '16/03/2026'"));
                Assert.Equal(1, Scalar(c, "Set dateformat dmy; select Cod from TAB_Datas where Data = convert(date,'5/3/2026')"));
                // The varchar variable converts to date under dmy; both rows have Dia of 16 March,
                // so the count is 2.
                Assert.Equal(2, Scalar(c, "Set dateformat dmy; declare @d varchar(10) = '16/03/2026'; select count(*) from TAB_Datas where Dia = @d"));
                // a Date parameter against a date column and a datetime cut to its date
                Exec(c, "Set dateformat mdy");
                // The session is now mdy, but this batch sets dmy itself. The Date parameter
                // matches Dia in both rows.
                Assert.Equal(2, Scalar(c, "Set dateformat dmy; select count(*) from TAB_Datas where Dia = @Data", new DateTime(2026, 3, 16)));
                // the DATEFORMAT set in a parameterised statement (sp_executesql) ends with it
                Assert.Equal(5, Scalar(c, "select month('05/03/2026')"));
                Assert.Equal(2, Scalar(c, "select Cod from TAB_Datas where convert(date, Data) = @Data", new DateTime(2026, 3, 16)));
                Assert.Equal(2, Scalar(c, "select count(*) from TAB_Datas where Data < getdate() and Dia <= convert(date, getdate())"));
            }
        }

        /// <summary>
        /// datetime starts at 1753-01-01 and smalldatetime holds 1900-01-01 to 2079-06-06 23:59: a value out of them
        /// is refused whether it comes as a string or as a datetime2 parameter (as EF sends a DateTime), and nothing is written.
        /// </summary>
        [Fact]
        public void DatesOutOfDatetimeAndSmalldatetimeRangeAreRefused()
        {
            using (var c = Open())
            {
                // Data is datetime NOT NULL and Hora is smalldatetime; row 1 holds the smallest
                // datetime and the largest smalldatetime, and both are accepted.
                Exec(c, "CREATE TABLE TAB_Prazos (Cod int, Data datetime NOT NULL, Hora smalldatetime NULL)");
                Exec(c, "insert into TAB_Prazos (Cod, Data, Hora) values (1, '1753-01-01', '2079-06-06 23:59')");
                // A year-1 literal falls below datetime's range, giving error 242 with the varchar
                // wording.
                var literal = Assert.Throws<SqlException>(() => Exec(c, "insert into TAB_Prazos (Cod, Data) values (2, '0001-01-01')"));
                Assert.Equal(242, literal.Number);
                Assert.Equal("The conversion of a varchar data type to a datetime data type resulted in an out-of-range value.", literal.Errors[0].Message);
                // The insert and the update both send DateTime.MinValue as datetime2, and each
                // must fail with 242 and the datetime2 wording, whether it adds a row or changes
                // row 1.
                foreach (var sql in new[] { "insert into TAB_Prazos (Cod, Data) values (3, @Data)", "update TAB_Prazos set Data = @Data" })
                    using (var cmd = new SqlCommand(sql, c))
                    {
                        cmd.Parameters.Add("@Data", SqlDbType.DateTime2).Value = DateTime.MinValue;
                        var parametro = Assert.Throws<SqlException>(() => cmd.ExecuteNonQuery());
                        Assert.Equal(242, parametro.Number);
                        Assert.Equal("The conversion of a datetime2 data type to a datetime data type resulted in an out-of-range value.", parametro.Errors[0].Message);
                    }
                // One day past smalldatetime's upper bound is refused when it comes from a string.
                var pequena = Assert.Throws<SqlException>(() => Exec(c, "update TAB_Prazos set Hora = '2079-06-07'"));
                Assert.Equal("The conversion of a varchar data type to a smalldatetime data type resulted in an out-of-range value.", pequena.Errors[0].Message);
                // from a datetime it is an arithmetic overflow
                Assert.Equal(8115, Assert.Throws<SqlException>(() => Scalar(c, "select cast(cast('1899-12-31' as datetime) as smalldatetime)")).Number);
                // Row 1 still holds its original values, and the count subquery shows that no
                // refused statement added a row.
                Assert.Equal(new DateTime(1753, 1, 1), Scalar(c, "select Data from TAB_Prazos"));
                Assert.Equal(new DateTime(2079, 6, 6, 23, 59, 0), Scalar(c, "select Hora from TAB_Prazos where Cod = 1 and (select count(*) from TAB_Prazos) = 1"));
            }
        }

        /// <summary>
        /// Entity Framework's FirstOrDefault shape: a CASE of bit casts inside a TOP subquery must
        /// still be bit when the outer query reads it, or GetBoolean would fail.
        /// </summary>
        [Fact]
        public void DerivedTableKeepsTheTypeOfItsComputedColumn()
        {
            using (var c = Open())
            {
                Exec(c, "CREATE TABLE TAB_Derivada (Cod int NOT NULL, Ativo bit NULL)");
                Exec(c, "INSERT INTO TAB_Derivada VALUES (1, 1)");
                // as Entity Framework sends FirstOrDefault
                using (var cmd = new SqlCommand("SELECT TOP (1) [Limit1].[Cod] AS [Cod], [Limit1].[C1] AS [C1] FROM (SELECT TOP (1) [Extent1].[Cod] AS [Cod], " +
                                                "CASE WHEN ([Extent1].[Ativo] = 1) THEN cast(1 as bit) ELSE cast(0 as bit) END AS [C1] FROM [dbo].[TAB_Derivada] AS [Extent1]) AS [Limit1]", c))
                using (var r = cmd.ExecuteReader())
                {
                    Assert.True(r.Read());
                    Assert.Equal("bit", r.GetDataTypeName(1));
                    Assert.True(r.GetBoolean(1));
                }
            }
        }

        [Fact]
        public void CaseOfDecimalsHoldsTheLargestScaleOfItsBranches()
        {
            using (var c = Open())
            {
                // Preco is decimal(18,2), while the CASE's other branch is decimal(18) with scale
                // 0. The result must keep scale 2, so 12.35 is not rounded to 12.
                Exec(c, "CREATE TABLE TAB_Precos (Cod int NOT NULL, Preco decimal(18,2) NULL)");
                Exec(c, "INSERT INTO TAB_Precos VALUES (1, 12.35)");
                // Entity Framework's Preco ?? 0m
                Assert.Equal(12.35m, Scalar(c, "SELECT CASE WHEN ([Extent1].[Preco] IS NULL) THEN cast(0 as decimal(18)) ELSE [Extent1].[Preco] END AS [C1] FROM [dbo].[TAB_Precos] AS [Extent1]"));
            }
        }

        [Fact]
        public void RolledBackTransactionLeavesNoRows()
        {
            using (var c = Open())
            {
                // Cod is an identity column, and Total defaults to 0.
                Exec(c, "CREATE TABLE TAB_Vendas (Cod int IDENTITY(1,1) NOT NULL, Total money NOT NULL DEFAULT 0, CONSTRAINT PK_TAB_Vendas PRIMARY KEY (Cod))");
                Exec(c, "INSERT INTO TAB_Vendas (Total) VALUES (5)");
                using (var t = c.BeginTransaction(IsolationLevel.ReadCommitted))
                {
                    Exec(c, "INSERT INTO TAB_Vendas (Total) VALUES (10)", t);
                    using (var cmd = new SqlCommand("select count(*) from TAB_Vendas", c, t))
                        Assert.Equal(2, (int)cmd.ExecuteScalar());
                    t.Rollback();
                }
                // scope_identity() comes back as a numeric value, which SqlClient hands over as
                // decimal.
                using (var cmd = new SqlCommand("INSERT INTO TAB_Vendas (Total) VALUES (20); select scope_identity()", c))
                    Assert.IsType<decimal>(cmd.ExecuteScalar());
                // After the rollback, only the rows with totals 5 and 20 remain.
                using (var cmd = new SqlCommand("select count(*) from TAB_Vendas", c))
                    Assert.Equal(2, (int)cmd.ExecuteScalar());
            }
        }

        [Fact]
        public void TransactionWritesAfterItsReadsThoughAnotherConnectionWroteInBetween()
        {
            using (var a = Open())
            using (var b = Open())
            {
                // Connection a opens a transaction and reads the table. Then connection b inserts
                // outside it, and a inserts and commits. The commit must finish within 5 seconds,
                // so a's earlier read must not hold up its write after b's commit.
                Exec(a, "CREATE TABLE TAB_Fila (Id int IDENTITY(1,1) PRIMARY KEY, Valor int)");
                using (var t = a.BeginTransaction(IsolationLevel.ReadCommitted))
                {
                    using (var cmd = new SqlCommand("select count(*) from TAB_Fila", a, t))
                        Assert.Equal(0, (int)cmd.ExecuteScalar());
                    Exec(b, "INSERT INTO TAB_Fila (Valor) VALUES (1)");
                    var inicio = DateTime.UtcNow;
                    Exec(a, "INSERT INTO TAB_Fila (Valor) VALUES (2)", t);
                    t.Commit();
                    Assert.True(DateTime.UtcNow - inicio < TimeSpan.FromSeconds(5));
                }
                // Read through b, the committed values 1 and 2 sum to 3.
                using (var cmd = new SqlCommand("select sum(Valor) from TAB_Fila", b))
                    Assert.Equal(3, (int)cmd.ExecuteScalar());
            }
        }

        [Fact]
        public void SysProceduresListsACreatedProcedureWithItsDates()
        {
            using (var c = Open())
            {
                // The procedure must show up in sys.procedures, queried with its create_date and
                // modify_date columns inside IF EXISTS.
                Exec(c, "CREATE PROCEDURE DropColumn @Tabela varchar(100) AS BEGIN SELECT 1 END");
                Assert.Equal(1, Scalar(c, "IF(EXISTS (SELECT name, create_date, modify_date FROM sys.procedures WHERE name = 'DropColumn')) SELECT 1 ELSE SELECT 0"));
            }
        }

        [Fact]
        public void ErrorsArriveAsSqlExceptionNumbers()
        {
            using (var c = Open())
            {
                // Error numbers as SqlClient reports them: 208 for an unknown object, 2627 for a
                // duplicate primary key, and 2714 for an existing table.
                var missing = Assert.Throws<SqlException>(() => Exec(c, "select * from TAB_NaoExiste"));
                Assert.Equal(208, missing.Number);
                Exec(c, "CREATE TABLE TAB_Unica (Cod int NOT NULL, CONSTRAINT PK_TAB_Unica PRIMARY KEY (Cod))");
                Exec(c, "insert into TAB_Unica values (1)");
                var dup = Assert.Throws<SqlException>(() => Exec(c, "insert into TAB_Unica values (1)"));
                Assert.Equal(2627, dup.Number);
                var exists = Assert.Throws<SqlException>(() => Exec(c, "CREATE TABLE TAB_Unica (Cod int)"));
                Assert.Equal(2714, exists.Number);
            }
        }

        [Fact]
        public void KeyWrittenAfterTheLastColumnWithoutACommaIsOnItsOwnColumns()
        {
            using (var c = Open())
            {
                // as 001 writes TAB_NotasCanceladas
                Exec(c, "CREATE TABLE TAB_Canceladas ([Cod] [int] IDENTITY(1,1) NOT NULL, [Integrado] [bit] NOT NULL CONSTRAINT [PK_TAB_Canceladas] PRIMARY KEY CLUSTERED ([Cod] ASC)) ON [PRIMARY]");
                Exec(c, "insert into TAB_Canceladas (Integrado) values (0)");
                Exec(c, "insert into TAB_Canceladas (Integrado) values (0)");
                Assert.Equal(2, Scalar(c, "select count(*) from TAB_Canceladas"));
                Assert.Equal(2627, Assert.Throws<SqlException>(() => Exec(c, "set identity_insert TAB_Canceladas on; insert into TAB_Canceladas (Cod, Integrado) values (1, 1)")).Number);
            }
        }
    }
}
