/*
 * Stock tests on the SqlServerStub fixture's ERP database. The constructor registers the EF
 * configuration and creates the database. It takes each needed table's CREATE TABLE statement from
 * the script EF generates for the model and runs it only if that table is missing. It then adds a
 * VIEW_ProdutosEstoque that sums TAB_ProdutosEstoque, and makes sure TAB_ConfiguradorGeral has one
 * row. NovoProduto and PreVenda save each parent before its child, so the generated Cod is ready
 * to use as a foreign key. Each test creates its own product and filters by its code.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes;
using Origem = Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Enumerados.Origem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades;
using Enumerados = Jalritor.ERP.Dominio.Relatorios.Gerencial.Estoques.Enumerados;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Estoques.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Estoques.Posicao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The stock jobs on the SQL Server stand-in: the available stock by its formula, an order item's
    /// components with their available stock, a scale label read into product, price and quantity, and
    /// the stock position report built from its filter.
    /// </summary>
    public class EstoqueTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public EstoqueTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            // The context is opened and disposed so that ContextoSemServidor's static constructor
            // sets the DbConfiguration before any context here is used.
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // CreateDatabaseScript gives the DDL for the whole model; only the tables listed
                // below are taken from it.
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                foreach (string tabela in new[] { "TAB_ConfiguradorGeral", "TAB_Produtos", "TAB_ProdutosGrupos", "TAB_ProdutosEstoque",
                    "TAB_PreVenda", "TAB_PreVendaItens", "TAB_PreVendaConfiguradorStatus", "TAB_PedidosItensComponentes",
                    "TAB_ConfiguradorCodigoBarrasEtiquetas", "TAB_ProdutosPrecos", "TAB_ProdutosCodigoBarra" })
                {
                    // The lazy match runs from the table's "create table" up to the first ");"
                    // after it, which is where that table's statement ends.
                    var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                    // The table name is the assert message, so a table the script lacks is named
                    // in the failure.
                    Assert.True(criar.Success, tabela);
                    // The trailing semicolon is cut so the statement fits after the IF OBJECT_ID
                    // guard, and the guard lets the constructor run again before each test.
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
                }
                // The stock view as the database has it: the stock rows of each product, company and type.
                if (db.Database.SqlQuery<int>("SELECT CASE WHEN OBJECT_ID('VIEW_ProdutosEstoque') IS NULL THEN 0 ELSE 1 END").Single() == 0)
                    db.Database.ExecuteSqlCommand("CREATE VIEW VIEW_ProdutosEstoque AS SELECT e.CodProdutos, p.CodProdutosGrupos, e.CodEmpresas, e.TipoEstoque, SUM(e.EstoqueAtual) AS EstoqueAtual "
                        + "FROM TAB_ProdutosEstoque e INNER JOIN TAB_Produtos p ON p.Cod = e.CodProdutos GROUP BY e.CodProdutos, p.CodProdutosGrupos, e.CodEmpresas, e.TipoEstoque");
                // A default settings row is added only when the table is empty, so runs after the
                // first add no more rows.
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                {
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral());
                    db.SaveChanges();
                }
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// An active product with its stock of type 1 in company 1.
        /// </summary>
        private int NovoProduto(DataBaseEntities db, decimal estoque, decimal custo)
        {
            // Each product gets a new group of its own, and the group is saved first so that
            // grupo.Cod is known.
            var grupo = new TAB_ProdutosGrupos { Descricao = "GERAL" };
            db.Set<TAB_ProdutosGrupos>().Add(grupo);
            db.SaveChanges();
            var produto = new TAB_Produtos { Descricao = "SEMENTE SOJA", Ativo = true, CodProdutosGrupos = grupo.Cod, ControlarLote = 0, ControlarGrade = 0 };
            db.Set<TAB_Produtos>().Add(produto);
            db.SaveChanges();
            // One stock row for company 1, type 1, client 0, with empty lot, serial and location;
            // the tests filter by the same company and type.
            db.Set<TAB_ProdutosEstoque>().Add(new TAB_ProdutosEstoque { CodEmpresas = 1, CodClientes = 0, CodProdutos = produto.Cod, TipoEstoque = 1, Lote = "", NumeroSerie = "", LocalEstoque = "", EstoqueAtual = estoque, Custo = custo });
            db.SaveChanges();
            return produto.Cod;
        }

        private void PreVenda(DataBaseEntities db, int codProduto, decimal quantidade, string situacao, bool statusDisponivel)
        {
            // Each pre-sale gets its own status row, so one test can mix available and unavailable
            // statuses.
            var status = new TAB_PreVendaConfiguradorStatus { Disponivel = statusDisponivel };
            db.Set<TAB_PreVendaConfiguradorStatus>().Add(status);
            db.SaveChanges();
            var preVenda = new TAB_PreVenda { CodEmpresas = 1, Situacao = situacao, Status = status.Cod };
            db.Set<TAB_PreVenda>().Add(preVenda);
            db.SaveChanges();
            db.Set<TAB_PreVendaItens>().Add(new TAB_PreVendaItens { CodPreVenda = preVenda.Cod, CodProdutos = codProduto, Quantidade = quantidade });
            db.SaveChanges();
        }

        [Fact]
        public void DisponivelDescontaDoEstoqueAsPreVendasEmAberto()
        {
            using (var db = Abrir())
            {
                // Stock is 10. Three pre-sales follow: 3 open ("N") with an available status, 4
                // with Situacao "C", and 5 open but with an unavailable status.
                int codProduto = NovoProduto(db, 10m, 2m);
                PreVenda(db, codProduto, 3m, "N", true);
                PreVenda(db, codProduto, 4m, "C", true);
                PreVenda(db, codProduto, 5m, "N", false);

                // Formula "+L1|-PRV" adds stock and takes off pre-sales. Only the open pre-sale
                // with an available status counts, so PreVenda is 3 and Saldo is 10 - 3 = 7. The
                // values are summed because Query can return more than one row per product.
                var disponivel = new EstoqueDisponivel(db).asFormula("+L1|-PRV").Query(new List<int> { 1 })
                    .Where(x => x.CodProdutos == codProduto).ToList();

                Assert.Equal(10m, disponivel.Sum(x => x.EstoqueAtual1));
                Assert.Equal(3m, disponivel.Sum(x => x.PreVenda));
                Assert.Equal(7m, disponivel.Sum(x => x.Saldo));
            }
        }

        [Fact]
        public void ComponentesDoItemTrazemOEstoqueDisponivel()
        {
            using (var db = Abrir())
            {
                int codComponente = NovoProduto(db, 10m, 1m);
                // A random item code keeps components saved by earlier runs on the same database
                // out of this query.
                int codItem = new Random().Next(1000, 1000000);
                new GravarProdutosComponentes(db).Gravar(new MV_ProdutosComponentes { Origem = Origem.PedidosItens, CodItens = codItem, CodProdutos = codComponente, Quantidade = 2m, LoteGrade = "" });

                // The formula is set on the in-memory settings to plain "+L1", so the available
                // stock equals the stock of 10.
                db.ConfGeral.FormulaEstoqueDisponivel = "+L1";
                var componentes = new ConsultarProdutosComponentes(db).CarregarDados(
                    new MV_FiltrosProdutosComponentes { Origem = Origem.PedidosItens, CodItens = codItem, CodEmpresas = 1 }, null);

                var componente = Assert.Single(componentes);
                Assert.Equal(codComponente, componente.CodProdutos);
                Assert.Equal(2m, componente.Quantidade);
                Assert.Equal(10m, componente.EstoqueDisponivel);
            }
        }

        [Fact]
        public void EtiquetaDeBalancaTrazProdutoValorEQuantidadePeloPreco()
        {
            using (var db = Abrir())
            {
                int codProduto = NovoProduto(db, 0m, 0m);
                // Price table 7 is linked both to the product's price and to the label layout, so
                // the lookup reads the price from that table.
                const int tabelaBalanca = 7;
                db.Set<TAB_ProdutosPrecos>().Add(new TAB_ProdutosPrecos { CodProdutos = codProduto, CodEmpresas = 1, CodProdutosPrecosTipos = tabelaBalanca, Preco = 20m });
                // The layout is 13 digits starting with "2", with the product in digits 2 to 7 and
                // the value in digits 8 to 12, and the product is found by its code.
                db.Set<TAB_ConfiguradorCodigoBarrasEtiquetas>().Add(new TAB_ConfiguradorCodigoBarrasEtiquetas
                {
                    Descricao = "BALANCA", DigitoInicialCodigoBarras = "2", TamanhoCodigoBarras = 13, DigitoInicialProduto = 2, DigitoFinalProduto = 7,
                    DigitoInicialValor = 8, DigitoFinalValor = 12, BuscaPor = CodigoBarrasEtiquetasBuscaPor.CodigoProduto, CodProdutosPrecosTipos = tabelaBalanca
                });
                db.SaveChanges();
                // The lookup runs for a session user of company 1, which is the company of the
                // price row.
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };

                // Product, then R$ 10.00, then the check digit.
                var produto = new ConsultaProdutoCodigoBarras(db).GetProduto("2" + codProduto.ToString("000000") + "01000" + "0");

                Assert.Equal(codProduto, produto.Cod);
                Assert.Equal(10m, produto.PrecoCodigoBarraVenda);
                Assert.Equal(20m, produto.PrecoUnitarioVenda);
                Assert.Equal(0.5m, produto.QuantidadeVenda);
            }
        }

        [Fact]
        public void CodigoExternoSemProdutoAvisaQueNaoEstaCadastrado()
        {
            using (var db = Abrir())
            {
                // An external code that matches no product gives this exact rule message.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new ConsultaProdutoCodigoBarras(db).GetProdutoPorCodigoExterno(987654321));
                Assert.Equal("Produto pesquisado não está cadastrado.", erro.Message);
            }
        }

        [Fact]
        public void PosicaoPorProdutoTrazEstoqueEValorPeloCusto()
        {
            int codProduto;
            // The product is saved in one context, and the report runs in another that reads it
            // back from the database.
            using (var db = Abrir())
                codProduto = NovoProduto(db, 10m, 2.5m);

            DataTable posicao;
            using (var db = Abrir())
                posicao = new Posicao(db).CarregaDados(new MV_Filtros
                {
                    Analise = Enumerados.Analise.Produto,
                    CodEmpresas = "1",
                    TipoEstoque = "1",
                    CodProdutos = new List<int> { codProduto },
                    MostrarTotalEstoque = true,
                    TipoCusto = Enumerados.TipoCusto.Custo
                });

            // Rows are picked by product code, since the report can include products from other
            // tests.
            var linha = posicao.Rows.Cast<DataRow>().Single(r => r["CodProdutos"].ToString() == codProduto.ToString());
            // Stock 10 at cost 2.5 gives Total 10 and TotalEstoque 10 × 2.5 = 25; P0 also carries
            // 10.
            Assert.Equal(10m, Convert.ToDecimal(linha["Total"]));
            Assert.Equal(25m, Convert.ToDecimal(linha["TotalEstoque"]));
            Assert.Equal(10m, Convert.ToDecimal(linha["P0"]));
        }
    }
}
