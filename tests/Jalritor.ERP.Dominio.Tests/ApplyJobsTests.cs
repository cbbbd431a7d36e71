/*
 * Runs two integration tests against a SQL Server database named by Banco, creating it on the
 * server when absent and building each table a test needs from the Entity Framework store model
 * through CriarTabela. Each test seeds rows with raw SQL in one context, runs the domain code in a
 * second and checks the outcome in a third, so results come from the database rather than from
 * tracked entities. The first test turns a pending Auryn order into a service order. The second
 * builds the inventory SQL and runs it with SqlQuery. Tables are created only when missing, so
 * they and their rows outlive a single test.
 */
using System;
using System.Data.Entity.Core.Metadata.Edm;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.Integracoes.Auryn;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The jobs whose queries read an OUTER APPLY, on the context over the SQL Server stand-in.
    /// </summary>
    public class ApplyJobsTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Database name used both in the CREATE DATABASE text and in every connection string; it
        /// is spliced into the SQL unquoted, so it must stay a plain identifier.
        /// </summary>
        private const string Banco = "ERPApply";
        private readonly SqlServerStub _servidor;

        public ApplyJobsTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            // Connects without a database name because Banco may not exist yet; the IF NOT EXISTS
            // guard lets each new test instance run this constructor again without error.
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = '" + Banco + "') CREATE DATABASE " + Banco, master).ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Each call gives a new context, and the tests open one per phase so checks read saved
        /// rows rather than objects still in memory.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString(Banco));

        [Fact]
        public void PendenciaAurynDeProdutoViraOrdemDeServicoComOPrecoDoERP()
        {
            using (var db = Abrir())
            {
                // Uses the default comIdentidade, so store-generated keys become IDENTITY columns
                // and rows inserted without Cod are numbered from 1.
                foreach (var tabela in new[] { typeof(TAB_AurynPendencias), typeof(TAB_AurynClientes), typeof(TAB_AurynPendenciasProdutos), typeof(TAB_AurynProdutos),
                    typeof(TAB_Clientes), typeof(TAB_AurynConfiguracoes), typeof(TAB_ProdutosPrecos), typeof(TAB_ClientesProdutosPrecos), typeof(TAB_OrdensServicosNew),
                    typeof(TAB_OrdensServicosNewProdutos), typeof(TAB_ClientesOcorrencias), typeof(TAB_AurynConfiguracoesCheckListObjetos), typeof(TAB_AurynCamposJSON),
                    typeof(TAB_ObjetosConfiguracaoCheckList), typeof(TAB_Objetos), typeof(TAB_AurynPendenciasCheckListObjetos), typeof(TAB_AurynTabelasPrecos) })
                    CriarTabela(db, tabela);
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_AurynClientes (CodAurynCliente, CodClientes) VALUES (10, 5)");
                // Cod is an identity column here, so the explicit 5 needs IDENTITY_INSERT on for
                // this statement; 5 is the ERP client that Auryn client 10 maps to on the previous
                // line.
                db.Database.ExecuteSqlCommand("SET IDENTITY_INSERT TAB_Clientes ON; INSERT INTO TAB_Clientes (Cod, Bloqueado) VALUES (5, 0); SET IDENTITY_INSERT TAB_Clientes OFF");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_AurynConfiguracoes (CodEmpresas, CodOrdensServicosNewTipos, CodProdutosPrecosTipos) VALUES (1, 2, 1)");
                // Price 40 for product 50 under price type 1, the type the configuration row
                // names; the expected total uses this price, not Auryn's value 35.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_ProdutosPrecos (CodProdutos, CodProdutosPrecosTipos, Preco) VALUES (50, 1, 40)");
                // Two sizes of the same product and model; only size 4 matches the pending item
                // below, so product 51 must not reach the order.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_AurynProdutos (CodigoIntegracaoProduto, CodigoIntegracaoModelo, CodigoIntegracaoTamanho, CodProdutos, DescricaoTamanho, Valor) " +
                    "VALUES (2, 3, 4, 50, 'A4', 35), (2, 3, 5, 51, 'A3', 60)");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_AurynPendencias (NumeroPedido, Data, ValorTotal, CodAurynCliente, CodFuncionario, TabelaDePreco, IdUsuario) " +
                    "VALUES (777, '2024-03-05 14:37:00', 70, 10, 0, '', 9)");
                // CodAurynPendencias 1 is the identity the pending order row above receives as the
                // first row of its table; quantity 2 of product 2, model 3, size 4 maps to ERP
                // product 50.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_AurynPendenciasProdutos (CodAurynPendencias, IdProduto, IdModelo, IdTamanho, Quantidade) VALUES (1, 2, 3, 4, 2)");
            }

            // Runs the conversion in its own context so the checks below read only what it saved.
            using (var db = Abrir())
                new Integracao("login", "senha", db).GerarOrdemServicoPendente(1);

            using (var db = Abrir())
            {
                var ordem = db.TAB_OrdensServicosNew.Single(o => o.NumeroControle == "Auryn-777");
                Assert.Equal(5, ordem.CodClientes);
                var item = db.TAB_OrdensServicosNewProdutos.Single(p => p.CodOrdensServicosNew == ordem.Cod);
                Assert.Equal(50, item.CodProdutos);
                Assert.Equal(2m, item.Quantidade);
                // 80 is quantity 2 times the ERP price 40; Auryn's 2 times 35, the pending total
                // of 70, would fail this check.
                Assert.Equal(80m, item.ValorTotal);
                // The pending order is expected to be removed once converted.
                Assert.False(db.TAB_AurynPendencias.Any());
            }
        }

        [Fact]
        public void InventarioDoDemonstrativoCreditosSTLevaOSaldoECustoDoKardexNaData()
        {
            using (var db = Abrir())
            {
                // comIdentidade false leaves Cod as a plain key column, so the inserts below can
                // give explicit Cod values without IDENTITY_INSERT; VIEW_ProdutosEstoque is built
                // as a table from its store entry so the query can read it.
                foreach (var tabela in new[] { typeof(TAB_Produtos), typeof(TAB_ProdutosEstoque), typeof(TAB_ProdutosGrupos), typeof(TAB_ProdutosMarcas), typeof(TAB_Kardex),
                    typeof(TAB_ProdutosPrecos), typeof(TAB_Empresas), typeof(TAB_Cidades), typeof(TAB_Notas), typeof(TAB_NotasItens), typeof(TAB_NaturezaOperacao), typeof(TAB_Clientes),
                    typeof(TAB_ProdutosICMS), typeof(VIEW_ProdutosEstoque), typeof(TAB_ConfiguradorGeral) })
                    CriarTabela(db, tabela, false);
                // columns the query reads that the model does not map
                db.Database.ExecuteSqlCommand("ALTER TABLE TAB_Produtos ADD ClassificacaoGrupo int NULL");
                db.Database.ExecuteSqlCommand("ALTER TABLE TAB_ProdutosGrupos ADD NaoConsiderarApuracaoCreditoICMSDecreto56541 bit NULL");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_ConfiguradorGeral (Cod, TipoEstoqueProprioEFDICMSIPI) VALUES (1, 1)");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Cidades (Cod, Estado) VALUES (1, 'SP')");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Empresas (Cod, CodCidades, AbreviaturaEmpresa) VALUES (1, 1, 'MATRIZ')");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_ProdutosGrupos (Cod, Familia, CalculoCusto) VALUES (1, '01', 0)");
                // Only product 7's NCM begins with 2202, the single NCM in the filters.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Produtos (Cod, Descricao, NCM, CodProdutosGrupos, ControlarLote) VALUES (7, 'REFRIGERANTE 2L', '22021000', 1, 0), (8, 'AGUA 500ML', '22011000', 1, 0)");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_ProdutosEstoque (Cod, CodProdutos, CodEmpresas, TipoEstoque) VALUES (1, 7, 1, 1), (2, 8, 1, 1)");
                // Product 7: 10 units in January at 2.50, 8 on the 31st at 3.00, 5 in February at 4.00; product 8 only in February.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Kardex (Cod, CodProdutos, CodEmpresas, TipoEstoque, Data, CustoMedio, EstoqueAtual) VALUES " +
                    "(1, 7, 1, 1, '2024-01-10', 2.5, 10), (2, 7, 1, 1, '2024-01-31', 3, 8), (3, 7, 1, 1, '2024-02-02', 4, 5), (4, 8, 1, 1, '2024-02-03', 1, 6)");
            }

            // The statement's inventory: own stock of company 1 at the date, products of ICMS-ST sold in the state.
            var filtros = new Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario.Entidades.Filtros
            {
                CodEmpresas = 1, Data = new DateTime(2024, 1, 31), CESTs = new System.Collections.Generic.List<string>(), NCMs = new System.Collections.Generic.List<string> { "2202" },
                TipoMotivoInventario = "02", TipoCustoInventario = "0", ControlaGraos = false, CreditoDecreto54308 = false, CodPrecosDeposito = 0,
                ControlaCliente = "", CodLocaisDeTerceiros = "", CodLocaisEmTerceiros = ""
            };
            using (var db = Abrir())
            {
                // SQLInventarioEFD returns SQL text built from the filters; the next line executes
                // it and maps its columns by name onto ProdutoInventario.
                string sql = new Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario.Inventario(db).SQLInventarioEFD(filtros);
                var produtos = db.Database.SqlQuery<Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario.Entidades.ProdutoInventario>(sql).ToList();
                // Exactly one product is expected: product 8 has no Kardex row up to the filter
                // date and its NCM lies outside the filter.
                var produto = Assert.Single(produtos);
                Assert.Equal(7, produto.Cod);
                // 8 and 3 come from the Kardex row on the filter date itself; the earlier row's 10
                // at 2.50 and the later row's 5 at 4.00 must both be passed over.
                Assert.Equal(8m, produto.EstoqueAtual);
                Assert.Equal(3m, produto.CustoMedio);
            }
        }

        /// <summary>
        /// Creates the entity's table from the model's store metadata, leaving out the keys between
        /// tables; a required column the test does not fill takes its type's empty value.
        /// </summary>
        private static void CriarTabela(DataBaseEntities db, Type entidade, bool comIdentidade = true)
        {
            // The store (SSpace) side of the model holds table names, schemas and column types in
            // SQL Server terms.
            var metadados = ((IObjectContextAdapter)db).ObjectContext.MetadataWorkspace;
            // Matches the CLR name against either the store type name or the table name,
            // preferring a type-name match when both exist; First throws if neither matches.
            var conjunto = metadados.GetItems<EntityContainer>(DataSpace.SSpace).Single().BaseEntitySets.OfType<EntitySet>()
                .Where(s => s.ElementType.Name == entidade.Name || s.Table == entidade.Name).OrderBy(s => s.ElementType.Name == entidade.Name ? 0 : 1).First();
            // Schema falls back to dbo, and the table name to the set name, when the store entry
            // leaves them null.
            string tabela = "[" + (conjunto.Schema ?? "dbo") + "].[" + (conjunto.Table ?? conjunto.Name) + "]";
            var chave = conjunto.ElementType.KeyMembers.Select(k => k.Name).ToList();

            var colunas = conjunto.ElementType.Properties.Select(p =>
            {
                string tipo = p.TypeName;
                // A type already ending in (max) is kept; otherwise a length, then max, then
                // precision and scale for decimal and numeric (defaulting to 18 and 2) are
                // appended, so a decimal with precision 19 and scale 4 becomes decimal(19,4).
                if (tipo.EndsWith("(max)")) { }
                else if (p.MaxLength.HasValue) tipo += "(" + p.MaxLength + ")";
                else if (p.IsMaxLength) tipo += "(max)";
                else if (tipo == "decimal" || tipo == "numeric") tipo += "(" + (p.Precision ?? 18) + "," + (p.Scale ?? 2) + ")";
                // With comIdentidade false a store-generated key becomes a plain column that the
                // test fills itself.
                string identidade = p.IsStoreGeneratedIdentity && comIdentidade ? " IDENTITY(1,1)" : "";
                // a column the test leaves out takes its type's empty value, as the entity would hold it
                string vazio = p.TypeName.Contains("char") || p.TypeName.Contains("text") ? "''" : p.TypeName.Contains("date") ? "'19000101'" : "0";
                // The char/text check runs first, so nvarchar gets '' and datetime gets the date
                // literal, while bit, int and decimal get 0; nullable and identity columns get no
                // default.
                return "[" + p.Name + "] " + tipo + identidade + (p.Nullable || identidade.Length > 0 ? " NULL" : " NOT NULL DEFAULT " + vazio);
            });

            // IF OBJECT_ID skips the CREATE for an existing table, leaving its columns and rows as
            // they are; the primary key lists the store model's key members in order.
            db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL CREATE TABLE " + tabela + " (" + string.Join(", ", colunas) +
                ", PRIMARY KEY (" + string.Join(", ", chave.Select(c => "[" + c + "]")) + "))");
        }
    }
}
