/*
 * Checks the customers' stock follow-up report, grouped by seller, against the ERP database on the
 * SqlServerStub fixture. The constructor first opens and disposes a context with no server, then
 * makes sure the ERP database exists through a master connection. It then creates the report's
 * view as a plain table from the model's own creation script, so the test can insert rows straight
 * into it. The test writes purchase and return rows for one customer and product on both sides of
 * an informed stock date. It renders the report as Word HTML and reads that customer's row back
 * cell by cell.
 */
using System;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.Relatorios.SellOut.AcompanhamentoEstoquesClientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Stock reports on the context over the SQL Server stand-in: the customers' stock follow-up
    /// (sell-out) from the customers' informed stock and their purchases.
    /// </summary>
    public class EstoquesClientesTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public EstoquesClientesTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // The statement does nothing when the database already exists. xUnit builds a new
                // instance of the class for every test, all sharing one fixture server, so every
                // constructor can run it.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
                CriarTabelas(db, "sellout.View_ProdutosEstoqueClientes");
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Creates the tables (here a view's rows) as the model's own CREATE TABLE script describes them.
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                // A name without a schema falls back to dbo.
                // "sellout.View_ProdutosEstoqueClientes" splits into schema sellout and name
                // View_ProdutosEstoqueClientes, and only the first two parts are used.
                string[] partes = tabela.Contains(".") ? tabela.Split('.') : new[] { "dbo", tabela };
                // The lazy [\s\S]*? stops at the first ");" after the header, so the match is that
                // one table's statement and does not run into the next one.
                var criar = Regex.Match(script, @"create table \[" + partes[0] + @"\]\.\[" + partes[1] + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                // Fails the test with the table's name when the model's script holds no such
                // table.
                Assert.True(criar.Success, tabela);
                // The trailing semicolon is dropped so the CREATE can follow the IF guard as one
                // statement. The guard lets a later test's constructor skip a table that already
                // exists.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        [Fact]
        public void AcompanhamentoEstoquesClientesPorVendedorSeparaVendasAteEDepoisDoEstoqueInformado()
        {
            var dataEstoque = new DateTime(2026, 3, 10);
            using (var db = Abrir())
            {
                // Every row has the same customer, product and seller, an informed stock of 50 and
                // QuantidadeVendas 0. The report's split into sales up to and after the stock date
                // can therefore only come from DataEmissao, Compras and Devolucoes.
                const string inserir = "INSERT INTO sellout.View_ProdutosEstoqueClientes (CodClientes, CodProdutos, CodVendedor, DataEmissao, Compras, Devolucoes, EstoqueInformado, QuantidadeVendas, DataEstoque, Produto, Cliente, Cidade, CodProdutosGrupos, ProdutosGrupos, Vendedor) "
                                     + "VALUES (7701, 8801, 5, @data, @compras, @devolucoes, 50, 0, @estoque, 'ADUBO NPK', 'REVENDA CAMPO VERDE', 'PASSO FUNDO', 3, 'FERTILIZANTES', 'JOAO')";
                // Bought 10 and returned 3 before the stock was informed, then bought 4 more after it.
                foreach (var (data, compras, devolucoes) in new[] { (dataEstoque.AddDays(-5), 10m, 0m), (dataEstoque.AddDays(-3), 0m, 3m), (dataEstoque.AddDays(2), 4m, 0m) })
                    db.Database.ExecuteSqlCommand(inserir, new SqlParameter("@data", data), new SqlParameter("@compras", compras), new SqlParameter("@devolucoes", devolucoes), new SqlParameter("@estoque", dataEstoque));
            }

            string relatorio;
            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                // The period runs from a month before the stock date to a month after it, so all
                // three rows fall inside it.
                var filtros = new FiltrosAcompanhamentoEstoquesClientes { CodProdutos = 8801, Produtos = "ADUBO NPK", DataInicial = dataEstoque.AddMonths(-1), DataFinal = dataEstoque.AddMonths(1), AgruparPorVendedor = true, ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                // With ModoImpressao.WORD the bytes are read as UTF-8 text, so the HTML table can
                // be searched with regular expressions.
                relatorio = Encoding.UTF8.GetString(new AcompanhamentoEstoquesClientes(null, db).GerarBytes(filtros));
            }

            // Single fails the test if the customer is on no row or on more than one, so the
            // grouping must give this customer exactly one row.
            var linha = Regex.Matches(relatorio, "<tr>(.*?)</tr>", RegexOptions.Singleline).Cast<Match>().Single(m => m.Value.Contains("REVENDA CAMPO VERDE")).Groups[1].Value;
            var celulas = Regex.Matches(linha, "<td>(.*?)</td>").Cast<Match>().Select(m => m.Groups[1].Value).ToList();
            // Fields: ..., CodVendedor, Vendedor, QuantidadeVendas, EstoqueInformado, DataEstoque, VendasApos.
            Assert.Equal("JOAO", celulas[8]);
            // Purchases up to the stock date, net of returns: 10 bought minus 3 returned gives 7.
            // The 4 bought two days after the stock date are not counted here.
            Assert.Equal(7m, decimal.Parse(celulas[9], CultureInfo.CurrentCulture));
            Assert.Equal(50m, decimal.Parse(celulas[10], CultureInfo.CurrentCulture));
            // Cell 12 holds the 4 bought after the stock date. Cell 11, the stock date itself, is
            // not checked.
            Assert.Equal(4m, decimal.Parse(celulas[12], CultureInfo.CurrentCulture));
        }
    }
}
