/*
 * Runs stock, pricing, promotion, kit, supplier-association and purchase-requisition operations
 * against a real SQL Server database named ERP, which every test shares through the SqlServerStub
 * fixture. The constructor makes sure the database and the needed tables exist, then each test
 * seeds its own rows with NovoProduto or NovaRequisicao, runs one domain operation in its own
 * context, and reads the result back through a new context. Reading through a new context means
 * the assertions see what was saved, not entities still held in memory. Since the data outlives
 * each test, tests pick out their rows by the codes they created.
 */
using System;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Associacoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Associacoes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPromocoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;
using static Evvavex.RegrasPromocoes.Util.Enumerados;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The product, sale, stock and purchase jobs on the SQL Server stand-in: an order item priced
    /// at its table price and then by the promotion rules, a price rule and a kit writing table
    /// prices, stock movements with their ledger (kardex) line, and a purchase requisition cancelled.
    /// </summary>
    public class VendaEstoqueTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Shared by all tests of the class; its ConnectionString() with no argument points at the
        /// server and with "ERP" at the test database.
        /// </summary>
        private readonly SqlServerStub _servidor;

        /// <summary>
        /// xUnit builds a new instance for each test while sharing the fixture, so this setup runs
        /// before every test and each step must be safe to repeat.
        /// </summary>
        public VendaEstoqueTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            // The ERP database may not exist yet, so this connection goes through the server's
            // default database, where CREATE DATABASE can run.
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // Only the listed tables are created; an operation that touches a table missing
                // from this list fails against the database.
                CriarTabelas(db, "TAB_ConfiguradorGeral", "TAB_Produtos", "TAB_ProdutosGrupos", "TAB_ProdutosPrecos", "TAB_ProdutosEstoque", "TAB_Kardex",
                    "TAB_PeriodoLancamentosDatas", "TAB_PedidosItens", "TAB_PreVendaItens", "TAB_OrdensServicosNewProdutos", "TAB_RegrasPromocoes", "TAB_RegrasPromocoesEmpresas",
                    "TAB_ProdutosPrecosTipos", "TAB_ProdutosPrecosMovimentacoes", "TAB_ProdutosPrecosRegras", "TAB_ProdutosPrecosRegrasProdutos", "TAB_ProdutosPrecosRegrasEmpresas",
                    "TAB_ProdutosPrecosRegrasCategorias", "TAB_ProdutosPrecosRegrasGrupoSimilaridade", "TAB_ProdutosPrecosRegrasProdutosGrupos", "TAB_ProdutosPrecosRegrasProdutosMarcas",
                    "TAB_ProdutosPrecosRegrasProdutosPrecosTipos", "TAB_Categorias", "TAB_Empresas", "TAB_ProdutosMarcas", "TAB_ProdutosKit", "TAB_ProdutosKitPrecos", "TAB_RequisicoesCompras", "TAB_Auditoria",
                    "TAB_Clientes", "TAB_ProdutosFornecedoresAssociar");
                // Seeds one empty general configuration row only when the table is empty; the
                // price-rule test reads this row back with First() and edits it.
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                {
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral());
                    db.SaveChanges();
                }
            }
        }

        /// <summary>
        /// A context over the ERP database with no user set; tests that need a session user assign
        /// SessionUser themselves.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Creates the tables as the model describes them (the CREATE TABLE statements of the
        /// model's own script), leaving out the keys between tables.
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            // EF's script for the whole model, from which each table's own CREATE TABLE statement
            // is cut out below.
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                // The lazy [\s\S]*? stops at the first ");" after the table's header, which ends
                // that table's statement and keeps the next statement out of the match.
                var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                // Fails the test with the table's name as the message when the model's script has
                // no such table.
                Assert.True(criar.Success, tabela);
                // The OBJECT_ID guard skips tables created by an earlier test, and the trailing
                // semicolon is trimmed so the statement runs as the body of the IF.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        /// <summary>
        /// Each call adds its own product group, so products never share one; the single stock row
        /// is for company 1, type 1, with empty lot, serial and location.
        /// </summary>
        private int NovoProduto(DataBaseEntities db, bool ativo, decimal estoque)
        {
            var grupo = new TAB_ProdutosGrupos { Descricao = "GERAL", CalculoCusto = 1 };
            db.Set<TAB_ProdutosGrupos>().Add(grupo);
            db.SaveChanges();
            // Lot and grade control are turned off, so the stock row below needs no lot or grade.
            var produto = new TAB_Produtos { Descricao = "ADUBO 20KG", Ativo = ativo, CodProdutosGrupos = grupo.Cod, ControlarLote = 0, ControlarGrade = 0 };
            db.Set<TAB_Produtos>().Add(produto);
            db.SaveChanges();
            db.Set<TAB_ProdutosEstoque>().Add(new TAB_ProdutosEstoque { CodEmpresas = 1, CodClientes = 0, CodProdutos = produto.Cod, TipoEstoque = 1, Lote = "", NumeroSerie = "", LocalEstoque = "", EstoqueAtual = estoque });
            db.SaveChanges();
            return produto.Cod;
        }

        [Fact]
        public void EntradaSomaAoEstoqueELancaNoKardex()
        {
            int codProduto;
            using (var db = Abrir())
            {
                codProduto = NovoProduto(db, true, 10m);
                // With AtualizaCustos false, only quantities change, not costs; SaveChanges
                // follows because the test reads the result from a new context.
                new Estoque(db).AcertoEstoque(new AcertoEstoque { CodProdutos = codProduto, CodEmpresas = 1, Tipo = TipoAcertoEstoque.Entrada, Quantidade = 5m, MotivoAcerto = "Compra", AtualizaCustos = false });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                // Starting stock 10 plus the entry of 5 gives 15, and the previous stock keeps the
                // 10 it had before the entry.
                var estoque = db.Set<TAB_ProdutosEstoque>().Single(e => e.CodProdutos == codProduto);
                Assert.Equal(15m, estoque.EstoqueAtual);
                Assert.Equal(10m, estoque.EstoqueAnterior);
                // The single kardex line records the entry: situation "E", the 5 moved as the note
                // quantity, and 15 as the stock after it.
                var kardex = db.Set<TAB_Kardex>().Single(k => k.CodProdutos == codProduto);
                Assert.Equal("E", kardex.Situacao);
                Assert.Equal(5m, kardex.QuantidadeNota);
                Assert.Equal(15m, kardex.EstoqueAtual);
            }
        }

        [Fact]
        public void AcertoParaMenosLancaADiferencaENomeiaODirecao()
        {
            int codProduto;
            using (var db = Abrir())
            {
                codProduto = NovoProduto(db, true, 10m);
                // An Acerto sets the stock to the quantity given instead of adding it: 10 becomes
                // 7.
                new Estoque(db).AcertoEstoque(new AcertoEstoque { CodProdutos = codProduto, CodEmpresas = 1, Tipo = TipoAcertoEstoque.Acerto, Quantidade = 7m, MotivoAcerto = "Inventário", AtualizaCustos = false });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                Assert.Equal(7m, db.Set<TAB_ProdutosEstoque>().Single(e => e.CodProdutos == codProduto).EstoqueAtual);
                // The kardex stores the size of the change, 10 − 7 = 3, and the motive gets the
                // previous stock and the direction of the change added to it.
                var kardex = db.Set<TAB_Kardex>().Single(k => k.CodProdutos == codProduto);
                Assert.Equal(3m, kardex.QuantidadeNota);
                Assert.Equal("Inventário [Est.Ant.: 10] - Acertou para menos.", kardex.Motivo);
            }
        }

        [Fact]
        public void DuasEntradasNoMesmoContextoSomamNaMesmaLinhaDeEstoque()
        {
            int codProduto;
            using (var db = Abrir())
            {
                // NovoProduto gives the product a stock row only for company 1, so company 2
                // starts with no row.
                codProduto = NovoProduto(db, true, 10m);
                // Both entries run before any save. The 8 asserted below is 5 + 3, so the second
                // call has to find and add to the row the first call added, not create a second
                // row or start again from zero.
                new Estoque(db).AcertoEstoque(new AcertoEstoque { CodProdutos = codProduto, CodEmpresas = 2, Tipo = TipoAcertoEstoque.Entrada, Quantidade = 5m, MotivoAcerto = "Compra", AtualizaCustos = false });
                new Estoque(db).AcertoEstoque(new AcertoEstoque { CodProdutos = codProduto, CodEmpresas = 2, Tipo = TipoAcertoEstoque.Entrada, Quantidade = 3m, MotivoAcerto = "Compra", AtualizaCustos = false });
                db.SaveChanges();
            }

            // Single also fails if the two entries produced two stock rows for company 2.
            using (var db = Abrir())
                Assert.Equal(8m, db.Set<TAB_ProdutosEstoque>().Single(e => e.CodProdutos == codProduto && e.CodEmpresas == 2).EstoqueAtual);
        }

        [Fact]
        public void ProdutoInativoNaoMovimentaEstoque()
        {
            using (var db = Abrir())
            {
                int codProduto = NovoProduto(db, false, 10m);
                // The product is created inactive, so even a one-unit sale is refused with a
                // business-rule exception.
                var erro = Assert.Throws<RegraDeNegocioException>(() =>
                    new Estoque(db).AcertoEstoque(new AcertoEstoque { CodProdutos = codProduto, CodEmpresas = 1, Tipo = TipoAcertoEstoque.Saida, Quantidade = 1m, MotivoAcerto = "Venda" }));
                Assert.Contains("não esta ativo", erro.Message);
                // Local shows the kardex entities held in this context, so it being empty means
                // nothing was added before the exception.
                Assert.Empty(db.Set<TAB_Kardex>().Local);
            }
        }

        [Fact]
        public void AssociacaoDoFornecedorSemProdutoNaoEGravada()
        {
            int codFornecedor;
            using (var db = Abrir())
            {
                // A customer row stands for the supplier; its code is all the association below
                // refers to.
                var fornecedor = db.Set<TAB_Clientes>().Add(new TAB_Clientes { Descricao = "FORNECEDOR DE ADUBO" });
                db.SaveChanges();
                codFornecedor = fornecedor.Cod;
            }

            using (var db = Abrir())
            {
                // The association has a supplier and the supplier's product code but no own
                // product, and Gravar is expected to refuse it.
                var erro = Assert.Throws<RegraDeNegocioException>(() =>
                    new GravarAssociacoes(db).Gravar(new MV_Associacoes { CodClientes = codFornecedor, CodProdutosAssociar = "AD-20" }, true));
                Assert.Contains("Produto da associação não informado", erro.Message);
            }

            // A fresh context confirms that no association for this supplier reached the database.
            using (var db = Abrir())
                Assert.False(db.Set<TAB_ProdutosFornecedoresAssociar>().Any(a => a.CodClientes == codFornecedor));
        }

        /// <summary>
        /// An order item of three units at the product's table price, and a promotion on the
        /// product; returns the item as stored after the promotion rules ran.
        /// </summary>
        private TAB_PedidosItens VendaComPromocao(DateTime inicioPromocao, DateTime fimPromocao)
        {
            // The promotion rules run over a whole order picked by its code, and the database is
            // shared between tests, so each call takes a random order code to keep its items apart
            // from other runs.
            int codPedido = new Random().Next(1000, 1000000);
            int codItem;
            using (var db = Abrir())
            {
                int codProduto = NovoProduto(db, true, 100m);
                db.Set<TAB_ProdutosPrecos>().Add(new TAB_ProdutosPrecos { CodProdutos = codProduto, CodEmpresas = 1, CodProdutosPrecosTipos = 1, Preco = 50m });
                db.Set<TAB_RegrasPromocoes>().Add(new TAB_RegrasPromocoes { Ativo = true, CodProdutos = codProduto, DataInicial = inicioPromocao, DataFinal = fimPromocao, QuantidadeMinima = 1, PercentualDescontoUnitario = 10m });
                db.SaveChanges();

                // The price column is nullable, so a missing price would become 0; here it is the
                // 50 added just above.
                decimal preco = db.Set<TAB_ProdutosPrecos>().Where(p => p.CodProdutos == codProduto && p.CodProdutosPrecosTipos == 1).Select(p => p.Preco).Single() ?? 0;
                // Three units at 50 give a table total of 150 before any promotion.
                var item = new TAB_PedidosItens { CodPedidos = codPedido, CodProdutos = codProduto, CodProdutosPrecosTipos = 1, Quantidade = 3m, ValorUnidade = preco, PrecoTabela = preco, ValorTotal = 3m * preco, Item = 1 };
                db.Set<TAB_PedidosItens>().Add(item);
                db.SaveChanges();
                codItem = item.Cod;
            }

            using (var db = Abrir())
            {
                // The promotion rules run with user 1 of company 1 as the session user.
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                // Applies the rules to every item of order codPedido as of today, with the
                // quantity check turned on.
                new RegrasPromocoesPedido(db, true).AplicarRegras(ValidarQuantidadeItens.Validar, 1, DateTime.Today, codPedido);
            }

            // Read in a new context so the item reflects what the rules saved.
            using (var db = Abrir())
                return db.Set<TAB_PedidosItens>().Single(i => i.Cod == codItem);
        }

        [Fact]
        public void VendaNoPrazoDaPromocaoLevaODescontoDaRegra()
        {
            // The promotion runs from yesterday to tomorrow, so today falls inside it.
            var item = VendaComPromocao(DateTime.Today.AddDays(-1), DateTime.Today.AddDays(1));

            Assert.NotNull(item.CodRegrasPromocoes);
            Assert.Equal(10m, item.PercentualDescontoRegraPromocao);
            // 10 % off 50 gives 45 a unit, and 3 × 45 = 135.
            Assert.Equal(135m, item.ValorTotal);
        }

        [Fact]
        public void PromocaoVencidaDeixaOPrecoDeTabela()
        {
            // The promotion ended yesterday, so the rules should leave the item alone.
            var item = VendaComPromocao(DateTime.Today.AddDays(-10), DateTime.Today.AddDays(-1));

            Assert.Equal(0, item.CodRegrasPromocoes ?? 0);
            // No rule attached and the total stays at 3 × 50 = 150.
            Assert.Equal(150m, item.ValorTotal);
        }

        [Fact]
        public void RegraDePrecoCalculaATabelaComMarkupSobreAOrigem()
        {
            int codProduto, codTabelaOrigem, codTabelaVenda, codRegra;
            using (var db = Abrir())
            {
                codProduto = NovoProduto(db, true, 10m);
                var origem = new TAB_ProdutosPrecosTipos { Descricao = "CUSTO" };
                var venda = new TAB_ProdutosPrecosTipos { Descricao = "VAREJO" };
                db.Set<TAB_ProdutosPrecosTipos>().Add(origem);
                db.Set<TAB_ProdutosPrecosTipos>().Add(venda);
                // Switches the shared configuration to markup pricing; the row stays changed in
                // the database after this test.
                db.Set<TAB_ConfiguradorGeral>().First().TipoGeracaoPrecoVenda = TipoGeracaoPrecoVenda.MRK;
                db.SaveChanges();
                codTabelaOrigem = origem.Cod;
                codTabelaVenda = venda.Cod;
                db.Set<TAB_ProdutosPrecos>().Add(new TAB_ProdutosPrecos { CodProdutos = codProduto, CodEmpresas = 1, CodProdutosPrecosTipos = codTabelaOrigem, Preco = 100m });
                // The rule reads prices from the CUSTO table and writes them to the VAREJO table,
                // adding 30 % on top of the origin price.
                var regra = new TAB_ProdutosPrecosRegras { CodTiposEstoque = 1, CodProdutosPrecosTipos = codTabelaOrigem, CodProdutosPrecosTiposAtualizar = codTabelaVenda, ValorBaseOrigem = TipoValorBaseOrigem.TabelaPreco, PercentualMargem = 30m };
                db.Set<TAB_ProdutosPrecosRegras>().Add(regra);
                db.SaveChanges();
                codRegra = regra.Cod;
                // Ties the rule to this one product, so only its price is recalculated.
                db.Set<TAB_ProdutosPrecosRegrasProdutos>().Add(new TAB_ProdutosPrecosRegrasProdutos { CodProdutosPrecoRegras = codRegra, CodProdutos = codProduto });
                db.SaveChanges();
            }

            // Runs only the rule created here, picked by its code.
            using (var db = Abrir())
                new AtualizaProdutosPreco(db).AtualizaPrecosRegras(new System.Collections.Generic.List<int> { codRegra });

            // 100 on the origin table plus 30 % gives 130 on the sale table.
            using (var db = Abrir())
                Assert.Equal(130m, db.Set<TAB_ProdutosPrecos>().Single(p => p.CodProdutos == codProduto && p.CodProdutosPrecosTipos == codTabelaVenda).Preco);
        }

        [Fact]
        public void KitTemNaTabelaASomaDosPrecosDosComponentesPelasQuantidades()
        {
            int codKit;
            using (var db = Abrir())
            {
                codKit = NovoProduto(db, true, 0m);
                int codParafuso = NovoProduto(db, true, 0m);
                int codPorca = NovoProduto(db, true, 0m);
                // Two components go into one kit: two screws at 10 and one nut at 5, both on price
                // table 3.
                new GravarProdutosKit(db).Gravar(new System.Collections.Generic.List<MV_ProdutosKitsConsulta>
                {
                    new MV_ProdutosKitsConsulta { CodProdutosPai = codKit, CodProdutos = codParafuso, Quantidade = 2m, CodProdutosPrecosTipos1 = 3, Precos1 = 10m },
                    new MV_ProdutosKitsConsulta { CodProdutosPai = codKit, CodProdutos = codPorca, Quantidade = 1m, CodProdutosPrecosTipos1 = 3, Precos1 = 5m }
                });
            }

            using (var db = Abrir())
            {
                Assert.Equal(2, db.Set<TAB_ProdutosKit>().Count(k => k.CodProdutosPai == codKit));
                // The kit's own price on table 3 is 2 × 10 + 1 × 5 = 25, and both component rows
                // were stored.
                Assert.Equal(25m, db.Set<TAB_ProdutosPrecos>().Single(p => p.CodProdutos == codKit && p.CodProdutosPrecosTipos == 3).Preco);
            }
        }

        private int NovaRequisicao(DataBaseEntities db)
        {
            // The requisition starts in Normal situation and awaiting quotation, which is what
            // cancelling moves it out of.
            var requisicao = new TAB_RequisicoesCompras { CodEmpresas = 1, CodFuncionarios = 1, CodCentrosCusto = 1, Prioridade = RequisicoesComprasPrioridade.Normal,
                Status = RequisicoesComprasStatus.AguardandoCotacao, Situacao = RequisicoesComprasSituacao.Normal, DataRequisicao = DateTime.Today, DataDesejada = DateTime.Today.AddDays(7) };
            db.Set<TAB_RequisicoesCompras>().Add(requisicao);
            db.SaveChanges();
            return requisicao.Cod;
        }

        [Fact]
        public void RequisicaoDeCompraCanceladaGuardaOMotivo()
        {
            int cod;
            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                cod = NovaRequisicao(db);
                // Cancel runs with a session user set; the test then reads the saved row from a
                // new context.
                new CancelarRequisicoesCompras(db).Cancelar(cod, "Comprado por outra filial");
            }

            using (var db = Abrir())
            {
                var requisicao = db.Set<TAB_RequisicoesCompras>().Single(r => r.Cod == cod);
                Assert.Equal(RequisicoesComprasSituacao.Cancelada, requisicao.Situacao);
                Assert.Equal("Comprado por outra filial", requisicao.MotivoCancelamento);
            }
        }

        [Fact]
        public void RequisicaoDeCompraNaoECanceladaSemMotivo()
        {
            int cod;
            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                cod = NovaRequisicao(db);
                // A motive of one space counts as no motive and is refused.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new CancelarRequisicoesCompras(db).Cancelar(cod, " "));
                Assert.Contains("motivo", erro.Message);
            }

            // After the refusal, the stored requisition is still in Normal situation.
            using (var db = Abrir())
                Assert.Equal(RequisicoesComprasSituacao.Normal, db.Set<TAB_RequisicoesCompras>().Single(r => r.Cod == cod).Situacao);
        }
    }
}
