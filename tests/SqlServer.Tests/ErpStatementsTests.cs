// Tests of the SQL Server stand-in on T-SQL forms of the ERP: 001's new database script making one table name in two
// schemas, the feeds' query hints, text codes and days compared with numbers and dates, money shares, and 014's
// HangFire login, user and schema.
using System;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Xunit;

namespace SqlServer.Tests
{
    public sealed class ErpStatementsTests : IClassFixture<SqlServerStub>
    {
        readonly SqlServerStub stub;

        public ErpStatementsTests(SqlServerStub stub)
        {
            this.stub = stub;
            Scalar(stub.ConnectionString(), "IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'Esquemas') CREATE DATABASE Esquemas");
        }

        static object Scalar(string cs, string sql)
        {
            using (var c = new SqlConnection(cs))
            {
                c.Open();
                using (var cmd = new SqlCommand(sql, c)) return cmd.ExecuteScalar();
            }
        }

        object Scalar(string sql) { return Scalar(stub.ConnectionString("Esquemas"), sql); }

        static string NewDataBaseScript()
        {
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (dir != null && !Directory.Exists(Path.Combine(dir.FullName, "001_AtualizacaoDataBase"))) dir = dir.Parent;
            return File.ReadAllText(Path.Combine(dir.FullName, "001_AtualizacaoDataBase", "src", "Scripts_ERP", "SQLsNewDataBase.sql"));
        }

        [Fact]
        public void NewDataBaseScriptKeepsEachSchemasTableApart()
        {
            // the script's schemas, then its tables named TAB_Produtos and TAB_ART (dbo's and crm's, dbo's and agrotoxico's)
            var statements = Regex.Split(NewDataBaseScript(), @";\r?\n")
                .Where(s => s.Contains("create schema") || Regex.IsMatch(s, @"\]\.\[(TAB_Produtos|TAB_ART)\]'", RegexOptions.IgnoreCase)).ToList();
            Assert.Equal(17, statements.Count);
            Scalar(string.Join(";\r\n", statements));

            Assert.NotEqual(Scalar("SELECT OBJECT_ID('TAB_ART')"), Scalar("SELECT OBJECT_ID('[agrotoxico].[TAB_ART]')"));
            Assert.Equal(DBNull.Value, Scalar("SELECT COL_LENGTH('TAB_ART', 'UsuarioIntegracoesEstaduais')"));
            Assert.Equal(-1, Scalar("SELECT COL_LENGTH('agrotoxico.TAB_ART', 'UsuarioIntegracoesEstaduais')"));
            Scalar("INSERT INTO crm.TAB_Produtos DEFAULT VALUES");
            Assert.Equal(0, Scalar("SELECT COUNT(*) FROM TAB_Produtos"));
            Assert.Equal(1, Scalar("SELECT COUNT(*) FROM [crm].[TAB_Produtos]"));
            Assert.Equal("crm,dbo", Scalar("SELECT STUFF((SELECT ',' + s.name FROM sys.tables t JOIN sys.schemas s ON s.schema_id = t.schema_id " +
                                           "WHERE t.name = 'TAB_Produtos' ORDER BY s.name FOR XML PATH('')), 1, 1, '')"));
        }

        [Fact]
        public void QueryHintsAreTaken()
        {
            // the feeds' day series (Implanta's CTE_Datas) runs past SQL Server's default 100 levels under MAXRECURSION 0
            Assert.True((int)Scalar("WITH CTE_Datas AS (SELECT CONVERT(DATE, '01/01/2013') AS DataAtual, DATEADD(DAY, 1, CONVERT(DATE, '01/01/2013')) AS Limite " +
                                    "UNION ALL SELECT Limite, DATEADD(DAY, 1, Limite) FROM CTE_Datas WHERE DATEADD(DAY, 1, Limite) < CURRENT_TIMESTAMP) " +
                                    "SELECT COUNT(*) FROM CTE_Datas OPTION (MAXRECURSION 0, LOOP JOIN, OPTIMIZE FOR UNKNOWN)") > 3000);
        }

        [Fact]
        public void StringComparedWithNumberBecomesTheNumber()
        {
            // the feeds' codi_rev: a company code as text, filtered by the number asked for
            Assert.Equal("7", Scalar("SELECT codi_rev FROM (SELECT * FROM (SELECT CONVERT(VARCHAR(20), 7) AS codi_rev UNION ALL SELECT CONVERT(VARCHAR(20), 70)) AS Dados) tb WHERE codi_rev = 7"));
            var e = Assert.Throws<SqlException>(() => Scalar("SELECT 1 WHERE CONVERT(VARCHAR(20), 'A7') = 7"));
            Assert.Equal(245, e.Number);
            Assert.Equal("Conversion failed when converting the varchar value 'A7' to data type int.", e.Errors[0].Message);
        }

        [Fact]
        public void StringComparedWithDateBecomesTheDate()
        {
            // Corteva's stock: each day as text (date_pro) from a derived table, filtered by the dates asked for
            Assert.Equal(2, Scalar("SET DATEFORMAT dmy; SELECT COUNT(*) FROM (SELECT CONVERT(VARCHAR, CONVERT(DATE, d, 126)) AS date_pro FROM " +
                                   "(SELECT CONVERT(DATETIME, '2026-11-04T00:00:00', 126) AS d UNION ALL SELECT CONVERT(DATETIME, '2026-11-11T00:00:00', 126)) AS dias) Dados " +
                                   "WHERE date_pro >= CONVERT(DATE, '04/11/2026', 103) AND date_pro <= CONVERT(DATE, '11/11/2026', 103)"));
        }

        [Fact]
        public void MoneyDividedByMoneyKeepsTheFraction()
        {
            // Ralsarex's ICMS of a lot: the item's ICMS times the lot's share of its quantity (money columns); int by int stays whole
            Scalar("IF OBJECT_ID('TAB_NotasItensLote') IS NULL CREATE TABLE TAB_NotasItensLote (Cod int PRIMARY KEY, ValorICM money, Quantidade money, QuantidadeLiquida money); " +
                   "DELETE FROM TAB_NotasItensLote; INSERT INTO TAB_NotasItensLote VALUES (1, 6, 6, 10)");
            Assert.Equal(3.6m, Scalar("SELECT CONVERT(NUMERIC(18, 4), (ISNULL(it.ValorICM, 0)) * CASE ISNULL(it.Quantidade, 0) WHEN 0 THEN 1 ELSE it.Quantidade / it.QuantidadeLiquida END) FROM TAB_NotasItensLote it"));
            Assert.Equal(0.6m, Scalar("SELECT Quantidade / 10 FROM TAB_NotasItensLote"));
            Assert.Equal(3, Scalar("SELECT Cod * 7 / 2 FROM TAB_NotasItensLote"));
        }

        [Fact]
        public void HangFireLoginUserAndSchemaAreKept()
        {
            // 014's UsuarioHangfire: CriarUsuario, then VerificaUsuarioExiste
            string criar = "  IF NOT EXISTS (SELECT 1 FROM sys.syslogins WHERE [name] = 'HangFire') EXEC ('CREATE LOGIN [HangFire] WITH PASSWORD = ''Senha1'' ') \r\n" +
                           " IF NOT EXISTS (SELECT 1 FROM sys.sysusers WHERE [name] = 'HangFire') EXEC ('CREATE USER [HangFire] FOR LOGIN [HangFire]') \r\n" +
                           " IF NOT EXISTS (SELECT 1 FROM sys.schemas WHERE [name] = 'HangFire') EXEC ('CREATE SCHEMA [HangFire]') \r\n" +
                           " ALTER AUTHORIZATION ON SCHEMA::[HangFire] TO [HangFire] \r\n GRANT CREATE TABLE TO [HangFire] \r\n";
            const string existe = "SELECT Convert(bit, count(*)) FROM sys.sysusers WHERE name = 'HangFire'";
            Assert.Equal(false, Scalar(existe));
            Scalar(criar);
            Scalar(criar);
            Assert.Equal(true, Scalar(existe));
            Assert.Equal("HangFire", Scalar("SELECT u.name FROM sys.schemas s JOIN sys.sysusers u ON u.uid = s.principal_id WHERE s.schema_id = SCHEMA_ID('HangFire')"));
            Assert.Equal(1, Scalar(stub.ConnectionString().Replace("User ID=sa", "User ID=HangFire"), "SELECT COUNT(*) FROM sys.syslogins WHERE name = 'HangFire'"));
        }
    }
}
