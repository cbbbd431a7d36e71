/*
 * Tests the customer portal's HTTP actions against the ERP database, through the host that the
 * collection shares. The first test instance seeds one customer and its rows. Static fields carry
 * the customer and order keys from that seeding to every later instance. Each test sends a request
 * through Enviar with the portal token, then checks the status, the JSON body or the rows written.
 * The expected numbers follow from the seeded quantities.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP, on the ERP's database: the customer portal's products,
    /// orders and future deliveries and the sell-out stock a customer informs, for a customer of its own (of
    /// seller 2, so the mobile tests of seller 1 do not see its rows).
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class ApiPortalClienteTests
    {
        /// <summary>
        /// Static, because xUnit builds a new instance for each test. It gets its value in Criar
        /// only after SaveChanges has generated the key.
        /// </summary>
        static int CodCliente;
        static readonly object trava = new object();
        /// <summary>
        /// Read and set only under the lock on trava, so concurrent constructors seed at most once
        /// per process.
        /// </summary>
        static bool criado;
        static int codPedido;

        readonly HttpClient client;

        public ApiPortalClienteTests(ServidorApi servidor)
        {
            client = servidor.Host.Client;
            lock (trava)
            {
                // Set first, so a failed set-up fails its own test and is not repeated
                if (!criado)
                {
                    criado = true;
                    Criar();
                }
            }
        }

        // The customer, a product, a sales order of 10 with 4 delivered and a purchase order of the
        // customer, and a future sale of 100 with 10 returned, 30 shipped and 5 shipments returned
        static void Criar()
        {
            // SaveChanges runs several times because later rows need keys generated by earlier
            // ones: the customer's, the sales order's, the invoice's and its item's.
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                var cliente = db.TAB_Clientes.Add(new TAB_Clientes { Descricao = "Cooperativa do Portal", CPF = "44455566677", TipoPessoa = false, Cliente = true, Ativo = true, CodVendedores = 2 });
                var produto = db.TAB_Produtos.Add(new TAB_Produtos { Descricao = "Semente de Soja", Ativo = true });
                db.SaveChanges();
                // Read only after SaveChanges, which fills in the key that the database generated.
                CodCliente = cliente.Cod;

                // The product is in the store under its own category, priced in the store's price type
                int codCategoria = db.TAB_EcommerceCategorias.Where(c => c.CodECommerce == BancoERP.CodECommerce && c.Descricao == "Sementes").Select(c => c.Cod).First();
                // The product is listed under the store's "Sementes" category. First throws if
                // that seeded category is absent.
                db.TAB_ProdutosECommerce.Add(new TAB_ProdutosECommerce { CodProdutos = produto.Cod, CodECommerce = BancoERP.CodECommerce, CodEcommerceCategorias = codCategoria, Descricao = "" });
                // The price type is the store's own, so the Products test reads 25 back as the
                // price. Find gives null for an unknown store, which makes this line throw.
                db.TAB_ProdutosPrecos.Add(new TAB_ProdutosPrecos { CodProdutos = produto.Cod, CodEmpresas = BancoERP.CodEmpresa, CodProdutosPrecosTipos = db.TAB_ECommerce.Find(BancoERP.CodECommerce).CodProdutosPrecosTiposPreco, Preco = 25m });

                // Tipo "V" marks the sale that the Orders test expects. Its ValorLiquido of 250
                // comes back as ValorTotal.
                var venda = db.TAB_Pedidos.Add(new TAB_Pedidos { Cod = 7001, Tipo = "V", Numero = 7001, CodEmpresas = BancoERP.CodEmpresa, CodClientes = CodCliente, CodFuncionarios = 2, Status = 1, Data = new DateTime(2026, 10, 5), ValorLiquido = 250m });
                // A purchase order of the same customer, which the Orders test requires to be left
                // out of the single result.
                db.TAB_Pedidos.Add(new TAB_Pedidos { Cod = 7002, Tipo = "C", Numero = 7002, CodEmpresas = BancoERP.CodEmpresa, CodClientes = CodCliente, CodFuncionarios = 2, Status = 1, Data = new DateTime(2026, 10, 5) });
                db.SaveChanges();
                codPedido = venda.Cod;
                // 10 ordered with 4 delivered leaves a balance of 6, so the item counts as
                // pending.
                db.TAB_PedidosItens.Add(new TAB_PedidosItens { CodPedidos = venda.Cod, Item = 1, CodProdutos = produto.Cod, Quantidade = 10m, QuantidadeEntregue = 4m, ValorUnidade = 25m, ValorTotal = 250m });

                var nota = db.TAB_Notas.Add(new TAB_Notas { CodEmpresas = BancoERP.CodEmpresa, CodClientes = CodCliente, NumeroNota = 3301, DataEmissao = new DateTime(2026, 9, 1) });
                db.SaveChanges();
                var item = db.TAB_NotasItens.Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 100m, ValorUnitario = 2m, ValorTotal = 200m });
                db.SaveChanges();
                // Worked example for the future-delivery test: 100 sold minus 10 returned is 90.
                // 30 shipped minus 5 shipments returned is 25 delivered. 90 minus 25 leaves a
                // balance of 65.
                db.TAB_ProdutosVendaCompraFutura.Add(new TAB_ProdutosVendaCompraFutura { CodNotas = nota.Cod, CodNotasItens = item.Cod, CodProdutos = produto.Cod, Tipo = 1, Situacao = "N", QuantidadeFutura = 100m, DevolucaoFutura = 10m, RemessaFutura = 30m, DevolucaoRemessaFutura = 5m });
                db.SaveChanges();
            }
        }

        /// <summary>
        /// Builds each request with the portal token. A JSON body is attached only when one is
        /// given. The call blocks on Result until the response arrives.
        /// </summary>
        HttpResponseMessage Enviar(HttpMethod metodo, string url, JObject corpo = null)
        {
            var pedido = new HttpRequestMessage(metodo, url);
            if (corpo != null)
                pedido.Content = new StringContent(corpo.ToString(), System.Text.Encoding.UTF8, "application/json");
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", BancoERP.TokenPortalCliente);
            return client.SendAsync(pedido).Result;
        }

        /// <summary>
        /// Reads the body synchronously, for parsing as JSON.
        /// </summary>
        static string Corpo(HttpResponseMessage r) => r.Content.ReadAsStringAsync().Result;

        [Fact]
        public void Orders_TheCustomersSalesOnly()
        {
            // Only the customer and the store narrow the query: the order code is 0, and the date
            // and number are empty.
            var r = Enviar(HttpMethod.Get, "api/PedidosPortalCliente?codigosClientes=" + CodCliente + "&codPedido=0&dataLancamento=&numeroPedido=&codEcommerce=" + BancoERP.CodECommerce);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // Single fails if the purchase order 7002 is listed or if the sale is missing.
            var pedido = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal(codPedido, (int)pedido["CodPedido"]);
            Assert.Equal("7001", (string)pedido["NumeroPedido"]);
            Assert.Equal(250m, (decimal)pedido["ValorTotal"]);
        }

        [Fact]
        public void OrderItems_PendingOnes_WithTheirBalance()
        {
            var r = Enviar(HttpMethod.Get, "api/PedidosItensPortalCliente?codigosClientes=" + CodCliente + "&codPedido=0&dataLancamento=&numeroPedido=&somentePendentes=true&codEcommerce=" + BancoERP.CodECommerce);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var item = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal("Semente de Soja", (string)item["NomeProduto"]);
            Assert.Equal(4m, (decimal)item["Entregue"]);
            // 10 ordered minus 4 delivered.
            Assert.Equal(6m, (decimal)item["Saldo"]);
        }

        [Fact]
        public void FutureDelivery_SoldNetOfReturnsLessShipped()
        {
            var r = Enviar(HttpMethod.Get, "api/VendaEntregaFuturaPortalCliente?codigosClientes=" + CodCliente + "&vendaEntregaFuturaDetalhes=true");

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var item = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal("3301", (string)item["NumeroNota"]);
            // 100 sold minus 10 returned.
            Assert.Equal(90m, (decimal)item["Quantidade"]);
            // 30 shipped minus 5 shipments returned.
            Assert.Equal(25m, (decimal)item["Entregue"]);
            Assert.Equal(65m, (decimal)item["Saldo"]);
        }

        [Fact]
        public void SellOut_InformedStock_IsRecordedWithItsDate()
        {
            int codProduto;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                codProduto = db.TAB_Produtos.Where(p => p.Descricao == "Semente de Soja").Select(p => p.Cod).First();

            var r = Enviar(HttpMethod.Post, "api/ProdutosEstoqueClientesSellOut", new JObject { ["CodClientes"] = CodCliente, ["CodProdutos"] = codProduto, ["Quantidade"] = 12.5m });

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // Single holds only while this is the customer's only sell-out row, that is, one
                // post per fresh database.
                var estoque = Assert.Single(db.sellout_TAB_ProdutosEstoqueClientes.Where(x => x.CodClientes == CodCliente).ToList());
                Assert.Equal(12.5m, estoque.Quantidade);
                // DataCriacao is nullable, and Value throws if the action left it empty. Only the
                // date part is compared with today.
                Assert.Equal(DateTime.Today, estoque.DataCriacao.Value.Date);
            }
        }

        [Fact]
        public void Products_TheStoresWithTheCustomersPrice()
        {
            // Page 1 of size 10, filtered by the text "Soja". The customer is passed so that its
            // price applies.
            var r = Enviar(HttpMethod.Post, "api/ProdutosPortalCliente", new JObject { ["CodECommerce"] = BancoERP.CodECommerce, ["CodClientes"] = CodCliente, ["Pagina"] = 1, ["TamanhoPagina"] = 10, ["Produto"] = "Soja" });

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var resposta = JObject.Parse(Corpo(r));
            var produto = Assert.Single((JArray)resposta["Produtos"]);
            Assert.Equal("Semente de Soja", (string)produto["Descricao"]);
            Assert.Equal(25m, (decimal)produto["Preco"]);
            // The total count of matches, apart from the page's list.
            Assert.Equal(1, (int)resposta["QuantidadeRegistros"]);
        }
    }
}
