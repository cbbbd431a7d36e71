// Tests of the SQL Server stand-in on what 014's customer APIs and the Fusion routine send: a user scalar function
// called by Entity Framework ([dbo].[FUN_EmailCliente](...), whose body joins rows FOR XML PATH('')), and a
// FOR XML PATH('') subquery of TOP 3 in a query's select list.
using System.Data.SqlClient;
using Xunit;

namespace SqlServer.Tests
{
    public sealed class FuncoesTests : IClassFixture<SqlServerStub>
    {
        readonly SqlServerStub stub;

        public FuncoesTests(SqlServerStub stub)
        {
            this.stub = stub;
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
                new SqlCommand("IF OBJECT_ID('FUN_EmailCliente') IS NULL EXEC('CREATE function [dbo].[FUN_EmailCliente](@CodClientes int, @Tipo int) returns varchar(max) as begin " +
                    "return isnull(stuff((select '';'' + Email from TAB_ClientesEmail where CodClientes = @CodClientes and Tipo = @Tipo for xml path('''')), 1, 1, ''''), '''') end')", c).ExecuteNonQuery();
            }
        }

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
                Assert.Equal("nf@a.test;r&amp;d@a.test;x@a.test", r.GetString(1));
                Assert.True(r.Read());
                Assert.Equal("", r.GetString(1));
                Assert.False(r.Read());
            }
        }

        [Fact]
        public void ForXmlPathOfTopThreeGivesNullWhenNoRow()
        {
            using (var c = Open())
            using (var cmd = new SqlCommand("SELECT cli.Cod, (SELECT TOP 3 clie.Email + ', ' FROM TAB_ClientesEmail clie WHERE clie.CodClientes = cli.Cod ORDER BY clie.Cod FOR XML PATH('')) AS Email " +
                                            "FROM TAB_Clientes cli ORDER BY cli.Cod", c))
            using (var r = cmd.ExecuteReader())
            {
                Assert.True(r.Read());
                Assert.Equal("nf@a.test, geral@a.test, ", r.GetString(1));
                Assert.True(r.Read());
                Assert.True(r.IsDBNull(1));
            }
        }

        [Fact]
        public void UnknownUserFunctionIsRefused()
        {
            using (var c = Open())
                Assert.Equal(4121, Assert.Throws<SqlException>(() => new SqlCommand("SELECT dbo.FUN_Inexistente(1)", c).ExecuteScalar()).Number);
        }
    }
}
