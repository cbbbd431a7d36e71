// Tests of the SQL Server stand-in on the types of the feeds' columns: a view's and a derived table's through
// SELECT *, and a FOR XML PATH list under ISNULL (014's Fusion routine).
using System;
using System.Data.SqlClient;
using Xunit;

namespace SqlServer.Tests
{
    public sealed class ColumnTypesTests : IClassFixture<SqlServerStub>
    {
        readonly SqlServerStub stub;

        public ColumnTypesTests(SqlServerStub stub) { this.stub = stub; }

        void Exec(string sql)
        {
            using (var c = new SqlConnection(stub.ConnectionString()))
            {
                c.Open();
                new SqlCommand(sql, c).ExecuteNonQuery();
            }
        }

        object[] Row(string sql)
        {
            using (var c = new SqlConnection(stub.ConnectionString()))
            {
                c.Open();
                using (var r = new SqlCommand(sql, c).ExecuteReader())
                {
                    Assert.True(r.Read());
                    var row = new object[r.FieldCount];
                    r.GetValues(row);
                    return row;
                }
            }
        }

        [Fact]
        public void SelectStarKeepsTheTypesOfAViewAndOfADerivedTable()
        {
            Exec("CREATE TABLE TAB_Cidades (Cod int PRIMARY KEY, CodCidadeIBGE int); CREATE TABLE TAB_Notas (Cod int PRIMARY KEY, DataEmissao datetime, " +
                 "CodCidades int, CodCidadesInscricao int); CREATE TABLE TAB_NotasItens (Cod int PRIMARY KEY, CodNotas int, ValorICM money); " +
                 "INSERT INTO TAB_Cidades VALUES (1, 4314100); INSERT INTO TAB_Notas VALUES (7, '2026-12-03', 1, NULL); INSERT INTO TAB_NotasItens VALUES (1, 7, 92)");
            Exec("CREATE SCHEMA Basf");
            // Basf's items in the form of 001's view, which ImplantaController's route reads as SELECT *: muni_prp is char(7), its ISNULL's first argument's type
            Exec("CREATE VIEW [Basf].[BASF_INVOICE_INVOICEITEM] as select convert(varchar(max), nt.Cod) as codi_ven, convert(date, nt.DataEmissao, 126) as data_ven, " +
                 "isnull(nullif(convert(char(7), cidIns.CodCidadeIBGE), ''), cid.CodCidadeIBGE) as muni_prp, convert(numeric(18, 4), isnull(it.ValorICM, 0)) as icms_ivn " +
                 "from dbo.TAB_Notas nt inner join dbo.TAB_NotasItens it on it.CodNotas = nt.Cod inner join dbo.TAB_Cidades cid on cid.Cod = nt.CodCidades " +
                 "left join dbo.TAB_Cidades cidIns on cidIns.Cod = nt.CodCidadesInscricao");
            Assert.Equal(new object[] { "7", new DateTime(2026, 12, 3), "4314100", 92.0000m }, Row("SELECT * FROM Basf.BASF_INVOICE_INVOICEITEM WHERE codi_ven = 7"));
            // Ihara's and FMC's stock: the outer query reads the columns of SELECT * over the day's rows
            Assert.Equal(new object[] { "7", new DateTime(2026, 12, 3), 92.000m, 0.000m },
                Row("SELECT codi_rev, date_pro, SUM(qtde_pro) AS qtde_pro, qtdt_pro FROM (SELECT * FROM (SELECT DISTINCT CONVERT(VARCHAR(20), nt.Cod) AS codi_rev, " +
                    "CONVERT(DATE, '2026-12-03T00:00:00', 126) AS date_pro, CONVERT(NUMERIC(18,3), ISNULL(92, 0)) AS qtde_pro, CONVERT(NUMERIC(18,3), 0) AS qtdt_pro " +
                    "FROM TAB_Notas nt) AS Dados) tb WHERE codi_rev = 7 GROUP BY codi_rev, date_pro, qtdt_pro"));
        }

        [Fact]
        public void ForXmlPathListUnderIsNullIsKeptWhole()
        {
            // 014's Fusion routine: the client's e-mails joined, an empty text when it has none
            Exec("CREATE TABLE TAB_ClientesEmail (Cod int PRIMARY KEY, CodClientes int, Email varchar(100)); " +
                "INSERT INTO TAB_ClientesEmail VALUES (1, 5, 'joao@exemplo.com.br'), (2, 5, 'compras@exemplo.com.br')");
            Assert.Equal(new object[] { "joao@exemplo.com.br, compras@exemplo.com.br, ", "" },
                Row("SELECT isnull((SELECT TOP 3 clie.Email + ', ' FROM TAB_ClientesEmail clie WHERE clie.CodClientes = cli.Cod FOR XML PATH('')), '') as Email, " +
                    "isnull((SELECT TOP 3 clie.Email + ', ' FROM TAB_ClientesEmail clie WHERE clie.CodClientes = 6 FOR XML PATH('')), '') as Nenhum FROM (SELECT 5 AS Cod) cli"));
        }
    }
}
