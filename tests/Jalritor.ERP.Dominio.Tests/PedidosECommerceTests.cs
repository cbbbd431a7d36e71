/*
 * Creates the ERP database, and the model's tables from Entity Framework's own create script,
 * whenever they are missing. It then drives the e-commerce order jobs with order objects built in
 * memory. Each test first calls Preparar, which adds a new store and keys every integration code
 * with that store's Cod, so tests sharing the database don't collide; NovoPedido builds the
 * matching incoming order. Results are read back through new contexts or AsNoTracking queries, so
 * the assertions see what reached the database rather than tracked entities.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Pedidos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;
using Pedido = Jalritor.Integracoes.ECommerces.Entidades.Pedido;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The e-commerce order jobs on the context over the SQL Server stand-in, driven from the order
    /// objects the store clients hand over (a store type without a client, so nothing leaves the
    /// machine): an order saved as a sales order or a pre-sale with its items and payments, and
    /// the shipping data of an order sent back onto its document.
    /// </summary>
    public class PedidosECommerceTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public PedidosECommerceTests(SqlServerStub servidor)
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
                // The model's tables, as its own CREATE TABLE script describes them
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                // For each named table, the lazy regex cuts that table's CREATE TABLE out of the
                // script, up to the first closing parenthesis followed by a semicolon. The
                // semicolon is dropped, and the statement runs only when OBJECT_ID finds no such
                // table.
                foreach (string tabela in new[] { "TAB_Produtos", "TAB_Clientes", "TAB_Pedidos", "TAB_PedidosItens", "TAB_PreVenda", "TAB_PreVendaItens" })
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase).Value.TrimEnd(';'));

                // The rest of the model once; a name another schema took first is skipped
                if (db.Database.SqlQuery<int>("SELECT COUNT(*) FROM sys.tables").First() < 100)
                    foreach (Match criar in Regex.Matches(script, @"create table \[[a-z]+\]\.\[[A-Za-z0-9_]+\] \([\s\S]*?\);", RegexOptions.IgnoreCase))
                    {
                        // This pass runs only while sys.tables counts fewer than 100. Each
                        // statement is tried on its own, and a SqlException, such as one for a
                        // table already created above, is ignored so that the remaining tables
                        // still get created.
                        try { db.Database.ExecuteSqlCommand(criar.Value.TrimEnd(';')); }
                        catch (SqlException) { }
                    }

                // A configuration row with grade control off is added only when the table is
                // empty; the first test's merging of variant lines depends on that setting.
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                {
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { UsarControleGrade = false });
                    db.SaveChanges();
                }
            }
        }

        /// <summary>
        /// No active user is set here; the one test that needs a session user sets it on its own
        /// context.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// A store handing its orders over as the given document, a client with the CPF, a product
        /// linked to the store with two variants and a payment form (id 7, boleto, 30 days).
        /// </summary>
        private (int loja, int produto) Preparar(IntegraCom integraCom, string cpf)
        {
            using (var db = Abrir())
            {
                // IntegraCom chooses whether orders become sales orders or pre-sales; document
                // updates and shipping data integration are both switched on for the shipping
                // test.
                var loja = db.TAB_ECommerce.Add(new TAB_ECommerce { Tipo = TipoECommerce.PortalCliente, IntegraCom = integraCom, CodEmpresas = 1, HabilitarAtualizacaoDocumentos = true, IntegrarDadosEnvio = true });
                // Each test passes its own CPF, so the client that the order job finds by the
                // buyer's CPF is unique in the shared database.
                db.TAB_Clientes.Add(new TAB_Clientes { Descricao = "Cliente " + cpf, CPF = cpf, TipoPessoa = false, Ativo = true });
                var produto = db.TAB_Produtos.Add(new TAB_Produtos { Descricao = "Camiseta", Ativo = true });
                db.SaveChanges();

                // For a store with Cod 4 the codes are P-4, V1-4 and V2-4, matching what
                // NovoPedido puts on the order items for the same store.
                var vinculo = db.TAB_ProdutosECommerce.Add(new TAB_ProdutosECommerce { CodProdutos = produto.Cod, CodECommerce = loja.Cod, CodigoProdutoIntegracao = "P-" + loja.Cod });
                db.SaveChanges();
                db.TAB_ProdutosECommerceVariantes.Add(new TAB_ProdutosECommerceVariantes { CodProdutosECommerce = vinculo.Cod, CodProdutosGradeTipo = 1, CodigoVarianteIntegracao = "V1-" + loja.Cod });
                db.TAB_ProdutosECommerceVariantes.Add(new TAB_ProdutosECommerceVariantes { CodProdutosECommerce = vinculo.Cod, CodProdutosGradeTipo = 2, CodigoVarianteIntegracao = "V2-" + loja.Cod });
                // Maps the store's payment id 7, which NovoPedido's payment carries, to a boleto
                // with a 30-day interval between installments.
                db.TAB_EcommerceFormasPagamento.Add(new TAB_EcommerceFormasPagamento { CodEcommerce = loja.Cod, IdFormaPagamentoEcommerce = 7, FormaPagamento = (byte)TipoPreVendaFormasPagamento.Boleto, IntevaloDias = 30 });
                db.SaveChanges();
                return (loja.Cod, produto.Cod);
            }
        }

        /// <summary>
        /// Two lines of the same parent product, 1 × 10 and 2 × 10, add up to the 30 in ValorTotal
        /// and in the payment. The order Id is 900 followed by the store Cod, so each store's order
        /// is distinct.
        /// </summary>
        private static Pedido NovoPedido(int loja, string cpf) => new Pedido
        {
            Id = "900" + loja,
            Numero = "N" + loja,
            DataCriacao = new DateTime(2026, 3, 2),
            ValorTotal = 30m,
            Comprador = new Comprador { TipoPessoa = TipoPessoa.Fisica, CPF = cpf, CPFCNPJFormatado = cpf },
            ListaPedidoItens = new List<PedidoItem>
            {
                new PedidoItem { Nome = "Camiseta P", CodigoIntegracao = "V1-" + loja, CodigoIntegracaoProdutoPai = "P-" + loja, ProdutoVariante = true, Quantidade = 1, Preco = 10m, PrecoTabela = 10m },
                new PedidoItem { Nome = "Camiseta M", CodigoIntegracao = "V2-" + loja, CodigoIntegracaoProdutoPai = "P-" + loja, ProdutoVariante = true, Quantidade = 2, Preco = 10m, PrecoTabela = 10m }
            },
            QuantidadeParcelas = 2,
            Pagamentos = new List<Pagamento> { new Pagamento { Id = 7, Valor = 30m, Data = new DateTime(2026, 3, 2) } }
        };

        [Fact]
        public void PedidoDoECommerceViraPedidoDeVendaComItemUnicoEParcelas()
        {
            var (loja, produto) = Preparar(IntegraCom.Pedido, "11144477735");

            using (var db = Abrir())
            {
                var ecommerce = db.TAB_ECommerce.Find(loja);
                var pedido = NovoPedido(loja, "11144477735");
                int cod = new GravarPedidoECommerce(db).Grava(pedido, ecommerce).Cod;

                // AsNoTracking reads the row from the database instead of the entity this context
                // already holds.
                var gravado = db.TAB_Pedidos.AsNoTracking().Single(x => x.Cod == cod);
                Assert.Equal("V", gravado.Tipo);
                Assert.Equal("900" + loja, gravado.IntegracaoID);
                Assert.Equal(db.TAB_Clientes.Single(x => x.CPF == "11144477735").Cod, gravado.CodClientes);
                // Without grade control the two variant lines of the product become one line
                var item = db.TAB_PedidosItens.AsNoTracking().Single(x => x.CodPedidos == cod);
                Assert.Equal(produto, item.CodProdutos);
                // Quantities 1 + 2 = 3 and values 10 + 20 = 30 end up on the one merged line.
                Assert.Equal(3m, item.Quantidade);
                Assert.Equal(30m, item.ValorTotal);
                // The store's payment id 7 is a boleto in two installments 30 days apart
                var parcelas = db.TAB_PedidosFormasPagamento.AsNoTracking().Where(x => x.CodPedidos == cod).OrderBy(x => x.ParcelaCartao).ToList();
                // Ordered by ParcelaCartao, the 30 paid splits into two equal installments of 15.
                Assert.Equal(new decimal?[] { 15m, 15m }, parcelas.Select(x => x.valor));
                // The second installment is due two 30-day steps, 60 days in all, after the
                // order's creation date.
                Assert.Equal(new DateTime(2026, 5, 1), parcelas[1].Data);
                Assert.True(db.TAB_ECommerceProdutosDisponivel.Any(x => x.CodProdutos == produto));

                // The same order is not handed over twice
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarPedidoECommerce(db).Grava(NovoPedido(loja, "11144477735"), ecommerce));
                Assert.Contains("já integrado", erro.Message);
            }
        }

        [Fact]
        public void PedidoSemCPFOuCNPJDoCompradorNaoEIntegrado()
        {
            var (loja, _) = Preparar(IntegraCom.Pedido, "44477700068");

            // A store type without a client hands back an empty order
            using (var db = Abrir())
            {
                // Order id 900, with an ECommerces client built for the portal store type. The
                // buyer comes back without a CPF or CNPJ, and Integrar refuses the order.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new IntegrarPedidos(db).Integrar("900", loja,
                    new Jalritor.Integracoes.ECommerces.ECommerces(new ECommerceConfiguracao { Cod = loja, Tipo = Jalritor.Integracoes.ECommercesDelivery.Entidades.TipoECommerce.PortalCliente }), ""));
                Assert.Equal("CPF/CNPJ não informado no e-commerce.", erro.Message);
                Assert.False(db.TAB_Pedidos.Any(x => x.CodECommerce == loja));
            }
        }

        [Fact]
        public void PedidoDoECommerceViraPreVendaComPagamentos()
        {
            var (loja, produto) = Preparar(IntegraCom.PreVenda, "22255588846");

            using (var db = Abrir())
            {
                // The pre-sale path uses the same order object; only the store's IntegraCom
                // differs from the sales-order test.
                int cod = new GravarPreVendaECommerce(db).Grava(NovoPedido(loja, "22255588846"), db.TAB_ECommerce.Find(loja)).Cod;

                var preVenda = db.TAB_PreVenda.AsNoTracking().Single(x => x.Cod == cod);
                Assert.Equal("N", preVenda.Situacao);
                Assert.Equal(30m, preVenda.TotalVenda);
                // Summing the item quantities gives 3 whether or not the variant lines are merged
                // into one.
                Assert.Equal(3m, db.TAB_PreVendaItens.Where(x => x.CodPreVenda == cod).Sum(x => x.Quantidade));
                var parcelas = db.TAB_PreVendaFormasPagamento.Where(x => x.CodPreVenda == cod).ToList();
                Assert.Equal(2, parcelas.Count);
                Assert.All(parcelas, p => Assert.Equal(TipoPreVendaFormasPagamento.Boleto, p.Tipo));
            }
        }

        [Fact]
        public void DadosDeEnvioMarcamORastreioEAtualizamOStatusDoPedido()
        {
            var (loja, _) = Preparar(IntegraCom.Pedido, "33366699957");
            int cod, statusEnviado;
            using (var db = Abrir())
            {
                // The order is saved and the status mapping added in one context. The update then
                // runs in a second context and the checks in a third, so each stage reads what the
                // previous one committed.
                cod = new GravarPedidoECommerce(db).Grava(NovoPedido(loja, "33366699957"), db.TAB_ECommerce.Find(loja)).Cod;
                var status = db.TAB_PedidosStatus.Add(new TAB_PedidosStatus { Descricao = "Enviado" });
                db.SaveChanges();
                statusEnviado = status.Cod;
                // Store status 5 maps to the new ERP status, with updates applied on the ERP side.
                db.TAB_EcommerceStatusAtualizacao.Add(new TAB_EcommerceStatusAtualizacao { CodEcommerce = loja, CodStatusEcommerce = 5, CodStatusERP = statusEnviado, TipoAtualizacaoDocumento = TipoAtualizacaoDocumento.AtualizarERP });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1 };
                // The returning order refers to the saved document by CodPedidoPreVendaERP,
                // carries a tracking code and status 5, and has no payments.
                var enviado = new Pedido { CodPedidoPreVendaERP = cod, CodigoRastreio = "BR123", StatusId = 5 };
                new IntegrarPedido(new ECommerceConfiguracao { Cod = loja, Tipo = Jalritor.Integracoes.ECommercesDelivery.Entidades.TipoECommerce.PortalCliente }, db)
                    .IntegrarDadosEnvio(loja, new List<Pedido> { enviado });
            }

            using (var db = Abrir())
            {
                var pedido = db.TAB_Pedidos.AsNoTracking().Single(x => x.Cod == cod);
                Assert.True(pedido.CodigoRastreioIntegradoEcommerce);
                Assert.Equal(statusEnviado, pedido.Status);
                // The update records an interaction whose text names the new status in brackets.
                Assert.Contains(db.TAB_PedidosInteracoes.Where(x => x.CodPedidos == cod).Select(x => x.Texto).ToList(), t => t.Contains("[Enviado]"));
                // Without payments on the order sent back, the document's installments stay
                Assert.Equal(2, db.TAB_PedidosFormasPagamento.Count(x => x.CodPedidos == cod));
            }
        }
    }
}
