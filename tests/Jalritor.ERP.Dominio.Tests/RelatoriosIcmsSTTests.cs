/*
 * Integration tests that run the ICMS-ST, future-delivery, EFD inventory and stock-ledger code
 * against a SQL Server database named ERP, reached through the SqlServerStub class fixture. Each
 * constructor creates the ERP database if it is absent and then creates only the tables its tests
 * touch, if they are missing. The ICMS-ST class writes those tables from hand-made column lists;
 * the others cut each CREATE TABLE statement from the script the Entity Framework context
 * generates. Each test seeds rows with raw SQL or through the context's sets, calls the report or
 * rule, and asserts on the resulting HTML rows, PDF text, SQL text or recalculated ledger rows.
 */
using System;
using System.Data.SqlClient;
using System.Text;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923;
using Jalritor.ERP.Dominio.Repositorio;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The ICMS-ST reports built from their filters on the context over the SQL Server stand-in.
    /// </summary>
    public class RelatoriosIcmsSTTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Shared by every test of the class; ConnectionString() reaches the server without a
        /// database, and ConnectionString("ERP") reaches the test database.
        /// </summary>
        private readonly SqlServerStub _servidor;

        public RelatoriosIcmsSTTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            // Opens a ContextoSemServidor context and disposes it at once, before any connection
            // to the fixture's server is made; nothing from it is kept.
            ContextoSemServidor.Abrir().Dispose();
            // Connects without naming a database, because ERP may not exist yet and a connection
            // naming it would fail.
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // xUnit builds a new class instance for every test, so this constructor runs again
                // each time; the IF NOT EXISTS guard lets those reruns pass.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }

            using (var db = Abrir())
            {
                // Hand-written minimal definitions, each written as "name (columns)"; the reports
                // read these tables through raw SQL, so only these columns exist here.
                foreach (string tabela in new[]
                {
                    "TAB_Clientes (Cod int PRIMARY KEY, Descricao varchar(100) NULL)",
                    "TAB_Produtos (Cod int PRIMARY KEY, Descricao varchar(100) NULL)",
                    "TAB_Notas (Cod int PRIMARY KEY, CodEmpresas int NOT NULL, CodClientes int NOT NULL, NumeroNota bigint NOT NULL, DataEmissao datetime NOT NULL, Situacao varchar(1) NULL, Modelo varchar(2) NULL)",
                    "TAB_NotasItens (Cod int PRIMARY KEY, CodNotas int NOT NULL, CodProdutos int NOT NULL, DescricaoProduto varchar(100) NULL, SituacaoTributaria varchar(3) NULL, QuantidadeLiquida decimal(19,4) NOT NULL, ValorICM money NULL, ValorSubstituicaoTributaria money NULL)",
                    "TAB_NotasItensRessarcimentoICMSST (Cod int PRIMARY KEY, Quantidade decimal(12,4) NULL, CodNotasItensSaida int NOT NULL, CodNotasItensCompra int NOT NULL, CodNotas int NOT NULL)",
                })
                {
                    // The table name is the text before the first space, so "TAB_Clientes (Cod int
                    // PRIMARY KEY, ...)" yields "TAB_Clientes".
                    string nome = tabela.Substring(0, tabela.IndexOf(' '));
                    // OBJECT_ID is NULL only for a missing table, so a rerun of the constructor
                    // leaves existing tables and their rows in place.
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + nome + "') IS NULL CREATE TABLE " + tabela);
                }
            }
        }

        /// <summary>
        /// A fresh context on the ERP database for each call; callers dispose it with using.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Company <paramref name="empresa"/>: a March purchase of 10 units (ST 50) and a May purchase of 5
        /// units; in April a sale of 4 units (ICMS 6) fully covered by the March purchase, a sale of 6
        /// units covered 3 by March and 3 by May, and a sale with no refund link.
        /// </summary>
        private void Movimento(int empresa, int b)
        {
            // b is a key base added to every Cod, so two tests writing to the same tables don't
            // collide on primary keys; with b = 1000 the notes are 1001–1005, the items 1011–1015
            // and the refund links 1021–1023.
            using (var db = Abrir())
            {
                // Clients and the product are shared by all callers, so each is inserted only if
                // its key is absent.
                db.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT 1 FROM TAB_Clientes WHERE Cod = 1) INSERT INTO TAB_Clientes (Cod, Descricao) VALUES (1, 'Distribuidora'), (2, 'Mercado Bom Preço')");
                db.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT 1 FROM TAB_Produtos WHERE Cod = 7) INSERT INTO TAB_Produtos (Cod, Descricao) VALUES (7, 'REFRIGERANTE 2L')");
                // In this format {0} is the key base b and {1} is the company; 11 and 12 are notes
                // from client 1, and 501–503 are notes to client 2 dated in April.
                db.Database.ExecuteSqlCommand(string.Format("INSERT INTO TAB_Notas (Cod, CodEmpresas, CodClientes, NumeroNota, DataEmissao, Situacao, Modelo) VALUES " +
                    "({0}+1, {1}, 1, 11, '2024-03-05', 'N', '55'), ({0}+2, {1}, 1, 12, '2024-05-02', 'N', '55'), " +
                    "({0}+3, {1}, 2, 501, '2024-04-10', 'N', '55'), ({0}+4, {1}, 2, 502, '2024-04-12', 'N', '65'), ({0}+5, {1}, 2, 503, '2024-04-15', 'N', '55')", b, empresa));
                // Item b+11 carries ST 50 over 10 units (5 per unit) and item b+12 carries 30 over
                // 5 units (6 per unit); of the sale items, only b+13 carries ICMS (6).
                db.Database.ExecuteSqlCommand(string.Format("INSERT INTO TAB_NotasItens (Cod, CodNotas, CodProdutos, SituacaoTributaria, QuantidadeLiquida, ValorICM, ValorSubstituicaoTributaria) VALUES " +
                    "({0}+11, {0}+1, 7, '010', 10, 0, 50), ({0}+12, {0}+2, 7, '010', 5, 0, 30), " +
                    "({0}+13, {0}+3, 7, '060', 4, 6, 0), ({0}+14, {0}+4, 7, '060', 6, 0, 0), ({0}+15, {0}+5, 7, '060', 2, 0, 0)", b));
                // Each link ties a sale item to the purchase item that covers it, with the covered
                // quantity and the sale's note; b+14 is split 3 and 3 across both purchases, and
                // b+15 has no link.
                db.Database.ExecuteSqlCommand(string.Format("INSERT INTO TAB_NotasItensRessarcimentoICMSST (Cod, Quantidade, CodNotasItensSaida, CodNotasItensCompra, CodNotas) VALUES " +
                    "({0}+21, 4, {0}+13, {0}+11, {0}+3), ({0}+22, 3, {0}+14, {0}+11, {0}+4), ({0}+23, 3, {0}+14, {0}+12, {0}+4)", b));
            }
        }

        /// <summary>
        /// Returns the first &lt;tr&gt;…&lt;/tr&gt; that contains celula, or null. The tempered
        /// (?!&lt;/tr&gt;) parts stop a match from running into a later row, and Singleline lets
        /// '.' cross line breaks inside a row.
        /// </summary>
        private static string Linha(string relatorio, string celula)
        {
            var linha = Regex.Match(relatorio, "<tr>(?:(?!</tr>).)*" + Regex.Escape(celula) + "(?:(?!</tr>).)*</tr>", RegexOptions.Singleline);
            return linha.Success ? linha.Value : null;
        }

        /// <summary>The PDF's text line holding the given cell (the viewer prints a row's cells joined by " | ").</summary>
        private static string LinhaPdf(string relatorio, string celula)
        {
            // Matches a PDF text operator "(…) Tj" on one line ([^\n]) in which the cell appears
            // between "| " and " |". The cell therefore must be neither the first nor the last
            // cell of the row. Group 1 is the text inside the parentheses, or null when no line
            // matches.
            var linha = Regex.Match(relatorio, @"\(([^\n]*\| " + Regex.Escape(celula) + @" \|[^\n]*)\) Tj");
            return linha.Success ? linha.Groups[1].Value : null;
        }

        [Fact]
        public void ListagemNotasDivergentesMarcaAVendaCobertaPorCompraPosteriorAoPeriodo()
        {
            // Company 1 with key base 1000; the other test in this class uses company 2 and base
            // 2000.
            Movimento(1, 1000);

            string relatorio;
            using (var db = Abrir())
            {
                // AnoMes is given as yyyyMM, here April 2024, so only notes 501–503 fall in the
                // period.
                var filtros = new FiltrosListagemNotasDivergentes { CodEmpresas = 1, AnoMes = 202404 };
                // ISO-8859-1 maps every byte to one character, so the PDF's binary parts still
                // decode and Latin-1 text such as "Não" reads as written.
                relatorio = Encoding.GetEncoding("ISO-8859-1").GetString(new ListagemNotasDivergentes(null, db).GerarBytes(filtros));
            }

            // The sale is covered only by the March purchase, which lies before the period, so the
            // row ends with "Não".
            Assert.EndsWith("| Não", LinhaPdf(relatorio, "501"));
            // 3 of its 6 units come from the May purchase, after the April period.
            Assert.EndsWith("| Sim", LinhaPdf(relatorio, "502"));
            // Sale 503 has no refund link, so the listing has no line for it.
            Assert.Null(LinhaPdf(relatorio, "503"));
        }

        [Fact]
        public void DemonstrativoApuracaoIcmsSTCreditaOSTDaCompraEDebitaOIcmsDaVenda()
        {
            // Company 2 with key base 2000, so these rows sit apart from the listing test's rows.
            Movimento(2, 2000);

            string relatorio;
            using (var db = Abrir())
            {
                // The WORD print mode yields markup with HTML table rows, which Linha searches
                // after decoding.
                var filtros = new FiltrosDemonstrativoApuracaoIcmsST { CodEmpresas = 2, Empresa = "2", AnoMes = 202404, ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                // The expected cells below are built with string.Format, which uses the current
                // culture, and decimal literals such as 20.00m keep their two decimal places, so
                // they match only if the report formats values the same way.
                relatorio = Encoding.UTF8.GetString(new DemonstrativoApuracaoIcmsST(null, db).GerarBytes(filtros));
            }

            // Sale 501: 4 units of the purchase's ST 5 per unit (20) less its ICMS 6.
            Assert.Contains(string.Format("<td>{0}</td><td>{1}</td><td>{2}</td>", 20.00m, 6.00m, 14.00m), Linha(relatorio, "<td>501</td>"));
            // Sale 502: 3 units at 5 and 3 units of the May purchase at 6, no ICMS.
            Assert.Contains(string.Format("<td>{0}</td><td>{1}</td><td>{2}</td>", 33.00m, 0.00m, 33.00m), Linha(relatorio, "<td>502</td>"));
            // The product's total.
            Assert.Contains(string.Format("<td>{0}</td><td>{1}</td><td>{2}</td>", 53.00m, 6.00m, 47.00m), Linha(relatorio, "<td>REFRIGERANTE 2L</td>"));
        }
    }
}

namespace Jalritor.ERP.Dominio.Tests
{
    using System.Collections.Generic;
    using System.Data.Entity.Infrastructure;
    using System.IO;
    using System.Linq;
    using System.Web;
    using System.Web.SessionState;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
    using Jalritor.ERP.Dominio.Relatorios.Estoques.CompraVendaEntregaFutura;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;

    /// <summary>
    /// The future-delivery purchases/sales report built from its filter on the context over the SQL
    /// Server stand-in, inside a web request (the report leaves its file in the session).
    /// </summary>
    public class Fiscal3EntregaFuturaTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Shared by every test of the class; supplies the server and ERP connection strings.
        /// </summary>
        private readonly SqlServerStub _servidor;

        public Fiscal3EntregaFuturaTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // Same idempotent guard as above, because the constructor runs once per test.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // CreateDatabaseScript returns the DDL for the whole model; each needed table's
                // statement is then cut out of it.
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                foreach (string tabela in new[] { "TAB_Clientes", "TAB_NaturezaOperacao", "TAB_Notas", "TAB_NotasItens", "TAB_Produtos",
                    "TAB_ProdutosVendaCompraFutura", "TAB_ProdutosVendaCompraFuturaMovimentacao", "TAB_ProdutosFornecedores", "TAB_UsuariosEmpresas", "TAB_Usuarios" })
                {
                    // The lazy [\s\S]*? stops at the first ");" after the table header, so this
                    // assumes that text never appears inside a column definition.
                    var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                    // The table name is the failure message, so a table absent from the model is
                    // named when the test fails.
                    Assert.True(criar.Success, tabela);
                    // The trailing semicolon is dropped so the statement fits after the IF
                    // OBJECT_ID(...) IS NULL guard, and only missing tables are created.
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
                }
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void RemessaEntregaFuturaListaAsEntregasEDevolucoesDaVendaEOSaldoDoProduto()
        {
            // This context only seeds data; it is disposed before the report runs on a fresh
            // context.
            using (var db = Abrir())
            {
                var cliente = new TAB_Clientes { Descricao = "COOPERATIVA VALE" };
                // Each operation nature sets exactly one flag: future sale, delivery, delivery
                // return and sale return.
                var vendaFutura = new TAB_NaturezaOperacao { Descricao = "VENDA ENTREGA FUTURA", VendaEntregaFutura = true };
                var remessa = new TAB_NaturezaOperacao { Descricao = "REMESSA ENTREGA FUTURA", RemessaEntregaFutura = true };
                var devolucaoRemessa = new TAB_NaturezaOperacao { Descricao = "DEVOLUCAO DE REMESSA", DevolucaoRemessaEntregaFutura = true };
                var devolucaoSaldo = new TAB_NaturezaOperacao { Descricao = "DEVOLUCAO VENDA FUTURA", DevolucaoCompraVendaEntregaFutura = true };
                var produto = new TAB_Produtos { Descricao = "ADUBO NPK", UnidadeVenda = "SC" };
                db.Set<TAB_Clientes>().Add(cliente);
                db.Set<TAB_NaturezaOperacao>().AddRange(new[] { vendaFutura, remessa, devolucaoRemessa, devolucaoSaldo });
                db.Set<TAB_Produtos>().Add(produto);
                // SaveChanges fills each entity's Cod, and the notes below copy those keys, so
                // this save must come first.
                db.SaveChanges();

                // Every note belongs to company 1 and seller 9, the values the filter selects
                // further on.
                Func<long, DateTime, TAB_NaturezaOperacao, decimal, TAB_Notas> nota = (numero, data, natureza, valor) =>
                    new TAB_Notas { CodEmpresas = 1, CodClientes = cliente.Cod, CodNaturezaOperacao = natureza.Cod, NumeroNota = numero, DataEmissao = data, ValorContabil = valor, Situacao = "N", CodVendedor = 9 };
                var venda = nota(100, new DateTime(2025, 2, 1), vendaFutura, 1000m);
                var entrega1 = nota(101, new DateTime(2025, 2, 10), remessa, 600m);
                var retorno = nota(102, new DateTime(2025, 2, 12), devolucaoRemessa, 100m);
                // Dated 2025-02-20, still inside the 1–28 February filter, like all four notes.
                var cancelado = nota(103, new DateTime(2025, 2, 20), devolucaoSaldo, 200m);
                db.Set<TAB_Notas>().AddRange(new[] { venda, entrega1, retorno, cancelado });
                // Notes are saved before their items because each item copies the note's Cod.
                db.SaveChanges();

                Func<TAB_Notas, decimal, decimal, TAB_NotasItens> item = (n, quantidade, total) =>
                    new TAB_NotasItens { CodNotas = n.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = quantidade, ValorTotal = total };
                var itVenda = item(venda, 100, 1000);
                // Deliveries of 60, a delivery return of 10 and a sale return of 20, with totals
                // 600, 100 and 200.
                var itens = new[] { item(entrega1, 60, 600), item(retorno, 10, 100), item(cancelado, 20, 200) };
                db.Set<TAB_NotasItens>().Add(itVenda);
                db.Set<TAB_NotasItens>().AddRange(itens);
                db.SaveChanges();

                // The future record points at the sale note and its item and holds the 100 units
                // sold; it must be saved before the movements that carry its Cod.
                var futura = new TAB_ProdutosVendaCompraFutura { CodNotas = venda.Cod, CodNotasItens = itVenda.Cod, CodProdutos = produto.Cod, Tipo = 1, QuantidadeFutura = 100, Situacao = "N" };
                db.Set<TAB_ProdutosVendaCompraFutura>().Add(futura);
                db.SaveChanges();
                // Each non-sale item becomes a movement against the future record, with its net
                // quantity as the movement's quantity.
                db.Set<TAB_ProdutosVendaCompraFuturaMovimentacao>().AddRange(itens.Select(i => new TAB_ProdutosVendaCompraFuturaMovimentacao
                {
                    CodProdutosVendaCompraFutura = futura.Cod, CodNotas = i.CodNotas, CodNotasItens = i.Cod, CodProdutos = produto.Cod, Quantidade = i.QuantidadeLiquida, Situacao = "N"
                }));
                db.SaveChanges();
            }

            // Returns an action that restores the saved configuration; it is called in the finally
            // block.
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            // Sets up the current HttpContext with a session, because the report stores its output
            // file there instead of returning it.
            var sessao = RequisicaoWeb.AbrirComSessao("fiscal3", "Relatorio.aspx");
            try
            {
                using (var db = Abrir())
                {
                    // Sets the session user on the context to user 1 and company 1, the same
                    // company as the seeded notes and the filter.
                    db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                    var filtros = new FiltrosCompraVendaEntregaFutura
                    {
                        CodEmpresas = new List<int> { 1 },
                        Empresas = new List<string> { "MATRIZ" },
                        CodVendedores = new List<int> { 9 },
                        Vendedor = new List<string> { "JOAO" },
                        DataInicial = new DateTime(2025, 2, 1),
                        DataFinal = new DateTime(2025, 2, 28),
                        TipoCompraVenda = TipoCompraVenda.Venda,
                        MostrarResumoProdutos = true,
                        ModoImpressao = Jalritor.Util.ModoImpressao.WORD
                    };
                    // The panel of a page, where the report registers the script that opens the file.
                    var pagina = new System.Web.UI.Page();
                    var painel = new System.Web.UI.UpdatePanel();
                    pagina.Controls.Add(painel);
                    // Gerar returns nothing; the generated file has to be read back from the
                    // session.
                    new RemessaEntregaFutura(painel, db).Gerar(filtros);
                }

                // Reads every session item and keeps the only MemoryStream; Single fails the test
                // if the report stored none or more than one.
                var relatorio = Encoding.UTF8.GetString(Enumerable.Range(0, sessao.Count).Select(i => sessao[i]).OfType<MemoryStream>().Single().ToArray());

                // The deliveries less the returned delivery and the returned balance: 600 - 100 - 200.
                Assert.Equal(300m, decimal.Parse(Regex.Match(relatorio, "<dt>ValorTotalNotasReferenciadas</dt><dd>([^<]*)</dd>").Groups[1].Value));
                // 60 delivered less 10 returned; 100 sold less the 20 returned before delivery.
                Assert.Contains(string.Format("<td>ADUBO NPK</td><td>{0}</td><td>{1}</td><td>SC</td>", 50.0000m, 80.0000m), relatorio);
                // The delivery return is listed by its nature's description.
                Assert.Contains("<td>DEVOLUCAO DE REMESSA</td>", relatorio);
            }
            finally
            {
                // Clears the request before restoring the configuration, so later tests never see
                // this session, even when an assertion fails.
                HttpContext.Current = null;
                configuracao();
            }
        }
    }
}

namespace Jalritor.ERP.Dominio.Tests
{
    using System.Collections.Generic;
    using System.Data.Entity.Infrastructure;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;

    /// <summary>
    /// The EFD inventory's query built from its filter on the context over the SQL Server stand-in.
    /// </summary>
    public class Fiscal3InventarioTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Shared by every test of the class; supplies the server and ERP connection strings.
        /// </summary>
        private readonly SqlServerStub _servidor;

        public Fiscal3InventarioTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // Same extraction from the model's DDL as in the future-delivery tests, for the
                // tables the inventory query reads.
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                foreach (string tabela in new[] { "TAB_ConfiguradorGeral", "TAB_Empresas", "TAB_Cidades", "TAB_Clientes", "TAB_NaturezaOperacao", "TAB_Notas", "TAB_NotasItens", "TAB_Produtos" })
                {
                    var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                    Assert.True(criar.Success, tabela);
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
                }
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void InventarioMotivo02DeixaDeForaOsProdutosVendidosNoEstadoComIcms()
        {
            using (var db = Abrir())
            {
                // A single general configuration row, with TipoEstoqueProprioEFDICMSIPI set to 1.
                db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { TipoEstoqueProprioEFDICMSIPI = 1 });
                var sp = new TAB_Cidades { Descricao = "SAO PAULO", Estado = "SP" };
                var rj = new TAB_Cidades { Descricao = "RIO DE JANEIRO", Estado = "RJ" };
                db.Set<TAB_Cidades>().AddRange(new[] { sp, rj });
                // Cities are saved first because the company and the clients copy their Cod.
                db.SaveChanges();
                var empresa = new TAB_Empresas { Descricao = "DISTRIBUIDORA", CodCidades = sp.Cod };
                // The company and this client share the SP city, so sales to them stay inside the
                // state; the RJ client lies outside it.
                var paulista = new TAB_Clientes { Descricao = "MERCADO PAULISTA", CodCidades = sp.Cod };
                var carioca = new TAB_Clientes { Descricao = "MERCADO CARIOCA", CodCidades = rj.Cod };
                var venda = new TAB_NaturezaOperacao { Descricao = "VENDA", VendaMercadorias = true };
                // Refrigerante and isotonico share an NCM starting 2202, suco also starts 2202,
                // and agua does not, so the "2202" filter keeps three of the four products.
                var refrigerante = new TAB_Produtos { Descricao = "REFRIGERANTE", NCM = "22021000" };
                var suco = new TAB_Produtos { Descricao = "SUCO", NCM = "22029900" };
                var agua = new TAB_Produtos { Descricao = "AGUA", NCM = "22011000" };
                var isotonico = new TAB_Produtos { Descricao = "ISOTONICO", NCM = "22021000" };
                db.Set<TAB_Empresas>().Add(empresa);
                db.Set<TAB_Clientes>().AddRange(new[] { paulista, carioca });
                db.Set<TAB_NaturezaOperacao>().Add(venda);
                db.Set<TAB_Produtos>().AddRange(new[] { refrigerante, suco, agua, isotonico });
                db.SaveChanges();

                var dentro = new TAB_Notas { CodEmpresas = empresa.Cod, CodClientes = paulista.Cod, CodNaturezaOperacao = venda.Cod, NumeroNota = 1, DataEmissao = new DateTime(2024, 6, 10), Situacao = "N" };
                var fora = new TAB_Notas { CodEmpresas = empresa.Cod, CodClientes = carioca.Cod, CodNaturezaOperacao = venda.Cod, NumeroNota = 2, DataEmissao = new DateTime(2024, 6, 11), Situacao = "N" };
                // Dated 2 July, after the inventory date of 30 June.
                var depois = new TAB_Notas { CodEmpresas = empresa.Cod, CodClientes = paulista.Cod, CodNaturezaOperacao = venda.Cod, NumeroNota = 3, DataEmissao = new DateTime(2024, 7, 2), Situacao = "N" };
                db.Set<TAB_Notas>().AddRange(new[] { dentro, fora, depois });
                db.SaveChanges();
                // Only the refrigerante item is sold inside the state, up to the date, with ICMS
                // above zero: agua has zero ICMS, suco goes to RJ and isotonico is sold after the
                // date.
                db.Set<TAB_NotasItens>().AddRange(new[]
                {
                    new TAB_NotasItens { CodNotas = dentro.Cod, CodProdutos = refrigerante.Cod, QuantidadeLiquida = 1, ValorICM = 1.8m },
                    new TAB_NotasItens { CodNotas = dentro.Cod, CodProdutos = agua.Cod, QuantidadeLiquida = 1, ValorICM = 0m },
                    new TAB_NotasItens { CodNotas = fora.Cod, CodProdutos = suco.Cod, QuantidadeLiquida = 1, ValorICM = 1.2m },
                    new TAB_NotasItens { CodNotas = depois.Cod, CodProdutos = isotonico.Cod, QuantidadeLiquida = 1, ValorICM = 1.8m },
                });
                db.SaveChanges();

                // Motive "02" is the case under test; the CEST list and the client and third-party
                // location settings are left empty.
                var filtros = new RegrasDeNegocio.Fiscal.Inventario.Entidades.Filtros
                {
                    CodEmpresas = empresa.Cod,
                    Data = new DateTime(2024, 6, 30),
                    TipoMotivoInventario = "02",
                    TipoCustoInventario = "0",
                    NCMs = new List<string> { "2202" },
                    CESTs = new List<string>(),
                    ControlaCliente = "",
                    CodLocaisDeTerceiros = "",
                    CodLocaisEmTerceiros = ""
                };
                // SQLInventarioEFD only builds the SQL text; it is not run, and the assertions
                // check fragments of it.
                string sql = new Inventario(db).SQLInventarioEFD(filtros);

                // Only the soft drink sold inside the state with ICMS debited up to the date; the
                // isotonic's sale falls after it.
                Assert.Contains(" And prod.Cod Not In (" + refrigerante.Cod + ")", sql);
                // Each NCM in the filter becomes a prefix LIKE condition on the product.
                Assert.Contains(" prod.NCM like '2202%'", sql);
                // The query carries a CTE named IcmsInterno.
                Assert.Contains(", IcmsInterno as (", sql);
            }
        }
    }
}

namespace Jalritor.ERP.Dominio.Tests
{
    using System.Collections.Generic;
    using System.Data.Entity.Infrastructure;
    using System.Linq;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;

    /// <summary>
    /// The stock ledger's reprocessing (balances and costs recalculated row by row) on the context
    /// over the SQL Server stand-in.
    /// </summary>
    public class Fiscal3KardexTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Shared by every test of the class; supplies the server and ERP connection strings.
        /// </summary>
        private readonly SqlServerStub _servidor;

        public Fiscal3KardexTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                foreach (string tabela in new[] { "TAB_ConfiguradorGeral", "TAB_Empresas", "TAB_Clientes", "TAB_NaturezaOperacao", "TAB_Notas", "TAB_NotasItens",
                    "TAB_NotasReferenciadas", "TAB_NotasItensRateioFreteCTe", "TAB_Produtos", "TAB_ProdutosGrupos", "TAB_Kardex" })
                {
                    var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                    Assert.True(criar.Success, tabela);
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
                }
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void SimularReprocessamentoRecalculaSaldoECustoMedioDaCompra()
        {
            using (var db = Abrir())
            {
                // Sets stock type 1's name and per-client flag in the general configuration, the
                // type both the ledger rows and the filter use.
                db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { TipoEstoque1 = "Próprio", TipoEstoque1Cli = "N" });
                var empresa = new TAB_Empresas { Descricao = "LOJA" };
                var fornecedor = new TAB_Clientes { Descricao = "FORNECEDOR" };
                // A purchase nature that counts toward cost, adds to stock type 1 ("+") and is not
                // a return of an origin note.
                var compra = new TAB_NaturezaOperacao { Descricao = "COMPRA", Custo = true, DevolucaoNotaOrigem = false, TipoEstoque1 = "+" };
                var grupo = new TAB_ProdutosGrupos { Descricao = "BEBIDAS" };
                db.Set<TAB_Empresas>().Add(empresa);
                db.Set<TAB_Clientes>().Add(fornecedor);
                db.Set<TAB_NaturezaOperacao>().Add(compra);
                db.Set<TAB_ProdutosGrupos>().Add(grupo);
                db.SaveChanges();
                // The product is saved after its group so it can copy the group's Cod.
                var produto = new TAB_Produtos { Descricao = "CERVEJA", CodProdutosGrupos = grupo.Cod };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                var nota = new TAB_Notas { CodEmpresas = empresa.Cod, CodClientes = fornecedor.Cod, CodNaturezaOperacao = compra.Cod, NumeroNota = 77, DataEmissao = new DateTime(2024, 2, 1), Situacao = "N" };
                db.Set<TAB_Notas>().Add(nota);
                db.SaveChanges();
                // Purchase item of 30 units at 7.00 (210); it is only added here and is stored by
                // the SaveChanges that follows the opening row.
                db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 30, ValorUnitario = 7m, ValorTotal = 210m });

                // A codNotas of 0 gives a row with no note (null CodNotas, NumeroNota 0); Custo
                // and CustoMedio both take the given value, and every row uses stock type 1 and an
                // empty lot.
                Func<int, DateTime, string, decimal, decimal, decimal, TAB_Kardex> linha = (codNotas, data, situacao, quantidade, estoque, custoMedio) => new TAB_Kardex
                {
                    CodEmpresas = empresa.Cod, TipoEstoque = 1, CodProdutos = produto.Cod, Lote = "", CodNotas = codNotas == 0 ? (int?)null : codNotas,
                    NumeroNota = codNotas == 0 ? 0 : 77, Data = data, Situacao = situacao, Motivo = "", QuantidadeNota = quantidade, EstoqueAtual = estoque, Custo = custoMedio, CustoMedio = custoMedio
                };
                // The opening balance (before the period), the purchase and a sale recorded with
                // wrong balances and costs.
                db.Set<TAB_Kardex>().Add(linha(0, new DateTime(2024, 1, 2), "E", 10, 10, 5m));
                // Each ledger row is saved on its own, in date order; the results are later sorted
                // by Cod and read as purchase then sale.
                db.SaveChanges();
                // Stored with balance 35 and average 9, which the recalculation must replace with
                // 40 and 6.50.
                db.Set<TAB_Kardex>().Add(linha(nota.Cod, new DateTime(2024, 2, 1), "E", 30, 35, 9m));
                db.SaveChanges();
                // Sale of 15 stored with balance 20; recalculated from 40 it should leave 25.
                db.Set<TAB_Kardex>().Add(linha(0, new DateTime(2024, 2, 5), "S", 15, 20, 9m));
                db.SaveChanges();

                // The period starts 15 January, so the 2 January row acts as the opening balance
                // (10 at 5.00) and only the two February rows are recalculated.
                var filtros = new RegrasDeNegocio.Produto.Estoque.Entidades.EstoqueKardexReprocessar
                {
                    CodEmpresas = empresa.Cod,
                    TipoEstoque = new List<int> { 1 },
                    DataInicial = new DateTime(2024, 1, 15)
                };
                // Simular returns a pair: Item1 holds the recalculated rows and Item2 the rows
                // whose stored balance differs. The average is (10 × 5.00 + 30 × 7.00) / 40 = 260
                // / 40 = 6.50, and the purchase's own cost is its unit price of 7.00.
                var resultado = new EstoqueKardexReprocessar(db).Simular(filtros);

                var linhas = resultado.Item1.OrderBy(x => x.Cod).ToList();
                // Only the rows from the start date on are returned, not the opening balance.
                Assert.Equal(2, linhas.Count);
                // 10 units at 5.00 and 30 bought at 7.00: 40 units at 6.50; the sale leaves 25.
                Assert.Equal(40m, linhas[0].EstoqueAtual);
                Assert.Equal(7m, linhas[0].Custo);
                Assert.Equal(6.5m, linhas[0].CustoMedio);
                // A sale takes units out at the running average, so 40 − 15 = 25 units remain at
                // 6.50.
                Assert.Equal(25m, linhas[1].EstoqueAtual);
                Assert.Equal(6.5m, linhas[1].CustoMedio);
                // Item2 holds exactly one entry, for the sale row: 25 recalculated against the 20
                // stored.
                var divergente = Assert.Single(resultado.Item2);
                Assert.Equal(25m, divergente.EstoqueRecalculado);
                Assert.Equal(20m, divergente.EstoqueAtual);
            }
        }
    }
}
