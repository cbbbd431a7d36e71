/*
 * Checks the stock figures the host returns and the stock place printed on the delivery order.
 * Each test writes its rows through DataBaseEntities on top of those BancoERP.Criar stored.
 * ProdutoComEstoque is the shared setup: each call adds a new group, a new product and 10 of
 * type-1 stock at Local in BancoERP.CodEmpresa, and returns the product's Cod for the test to find
 * in the answer. The mobile tests read JSON arrays under the mobile token. The v2 test adds two
 * user-company links and removes them in finally. The delivery order is built in process by
 * OrdemEntrega, and its PDF text is searched with a regular expression.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.Relatorios.OrdemEntrega;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// The stock views of the ERP's database (001) over the rows recorded here: a product with
    /// stock in a place of the company, an open sales order of part of it and an invoice of it.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class EstoqueTests
    {
        /// <summary>
        /// This place is written into every stock row ProdutoComEstoque makes, and it is expected
        /// as a whole cell between " | " separators on the item's line of the delivery order.
        /// </summary>
        const string Local = "Galpao 2 - Prateleira B7";
        readonly HttpClient client;

        public EstoqueTests(ServidorApi servidor) { client = servidor.Host.Client; }

        /// <summary>A product of a group with 10 of own stock (type 1) in the company, at the place Local.</summary>
        static int ProdutoComEstoque(DataBaseEntities db, string descricao)
        {
            var grupo = db.TAB_ProdutosGrupos.Add(new TAB_ProdutosGrupos { Descricao = "Corretivos", Familia = "01" });
            // SaveChanges comes after each Add so the generated Cod of the group, then of the
            // product, can be used as a foreign key in the next row.
            db.SaveChanges();
            var produto = db.TAB_Produtos.Add(new TAB_Produtos { Descricao = descricao, Ativo = true, UnidadeVenda = "SC", CodProdutosGrupos = grupo.Cod });
            db.SaveChanges();
            // Slot 1 is the one BancoERP.Criar names own stock ("Próprio"), and the mobile answer
            // reports these 10 as EstoqueProprio.
            db.TAB_ProdutosEstoque.Add(new TAB_ProdutosEstoque { CodEmpresas = BancoERP.CodEmpresa, CodProdutos = produto.Cod, TipoEstoque = 1, EstoqueAtual = 10m, LocalEstoque = Local });
            db.SaveChanges();
            return produto.Cod;
        }

        [Fact]
        public void MobileStock_TheRecordedStockLessTheOpenSalesOrder()
        {
            int codProduto;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                codProduto = ProdutoComEstoque(db, "Ureia 50kg");
                // A status counting in the available stock, and an order of 3 of which 1 was delivered
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_PedidosStatus (Descricao, Disponivel) VALUES ('Aberto', 1)");
                // Status takes the highest Cod in TAB_PedidosStatus, which is the 'Aberto' row
                // just inserted, since identity keys grow. That row has Disponivel set to 1.
                var pedido = db.TAB_Pedidos.Add(new TAB_Pedidos { Cod = 702, Numero = 702, CodEmpresas = BancoERP.CodEmpresa, Tipo = "V", Situacao = "N", Status = db.TAB_PedidosStatus.Max(s => s.Cod), Data = DateTime.Today.AddDays(-60) });
                // The setting holds company codes as text, so this company is listed in it before
                // the stock is asked for.
                db.ConfGeral.CodEmpresasIntegracaoEstoquePedidosMobile = BancoERP.CodEmpresa.ToString();
                db.SaveChanges();
                // This leaves 3 − 1 = 2 still to deliver on the open order.
                db.TAB_PedidosItens.Add(new TAB_PedidosItens { CodPedidos = pedido.Cod, Item = 1, CodProdutos = codProduto, Quantidade = 3m, QuantidadeEntregue = 1m });
                db.SaveChanges();
            }
            var pedidoHttp = new HttpRequestMessage(HttpMethod.Get, "api/ProdutosEstoquesMobile");
            pedidoHttp.Headers.Authorization = new AuthenticationHeaderValue("Bearer", BancoERP.TokenMobile);

            var r = client.SendAsync(pedidoHttp).Result;

            string corpo = r.Content.ReadAsStringAsync().Result;
            Assert.True(r.StatusCode == HttpStatusCode.OK, corpo);
            var estoque = JArray.Parse(corpo).Single(p => (int)p["CodProduto"] == codProduto);
            Assert.Equal(BancoERP.CodEmpresa, (int)estoque["CodEmpresa"]);
            // Available stock is 10 − (3 ordered − 1 delivered) = 8, while own stock stays at the
            // recorded 10.
            Assert.Equal(8d, (double)estoque["EstoqueDisponivel"]);
            Assert.Equal(10d, (double)estoque["EstoqueProprio"]);
        }

        /// <summary>
        /// The v2 stock with the company linked to the API user and to another user: each product
        /// comes once for the company, one without own stock at 0.
        /// </summary>
        [Fact]
        public void MobileStockV2_EachProductOncePerCompany_WithoutOwnStockAtZero()
        {
            int[] vinculos;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // The API user is found by its login. codUsuario + 1 below links a different user
                // to the same company.
                int codUsuario = db.TAB_Usuarios.Single(u => u.Login == BancoERP.LoginApi).Cod;
                var deste = db.TAB_UsuariosEmpresas.Add(new TAB_UsuariosEmpresas { CodUsuarios = codUsuario, CodEmpresas = BancoERP.CodEmpresa });
                var doOutro = db.TAB_UsuariosEmpresas.Add(new TAB_UsuariosEmpresas { CodUsuarios = codUsuario + 1, CodEmpresas = BancoERP.CodEmpresa });
                db.SaveChanges();
                // The keys are kept so finally removes just these two links.
                vinculos = new[] { deste.Cod, doOutro.Cod };
            }
            try
            {
                var pedidoHttp = new HttpRequestMessage(HttpMethod.Get, "api/v2/ProdutosEstoquesMobile");
                pedidoHttp.Headers.Authorization = new AuthenticationHeaderValue("Bearer", BancoERP.TokenMobile);

                var r = client.SendAsync(pedidoHttp).Result;

                string corpo = r.Content.ReadAsStringAsync().Result;
                Assert.True(r.StatusCode == HttpStatusCode.OK, corpo);
                var produtos = JArray.Parse(corpo);
                // Comparing the count with the number of distinct product/company pairs proves no
                // pair repeats, even though two users are linked to the company.
                Assert.Equal(produtos.Count, produtos.Select(p => (int)p["CodProduto"] + "/" + (int)p["CodEmpresa"]).Distinct().Count());
                int codSoja;
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                    codSoja = db.TAB_Produtos.Where(p => p.Descricao == "Semente de Soja").Min(p => p.Cod);
                var soja = produtos.Single(p => (int)p["CodProduto"] == codSoja);
                Assert.Equal(BancoERP.CodEmpresa, (int)soja["CodEmpresa"]);
                // With no own stock row for the company, the product still comes for it, with
                // EstoqueProprio 0 rather than being left out.
                Assert.Equal(0d, (double)soja["EstoqueProprio"]);
            }
            finally
            {
                // The removal sits in finally so it runs even when an assert fails.
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    db.TAB_UsuariosEmpresas.RemoveRange(db.TAB_UsuariosEmpresas.Where(v => vinculos.Contains(v.Cod)));
                    db.SaveChanges();
                }
            }
        }

        [Fact]
        public void DeliveryOrder_ShowsTheItemsStockPlace()
        {
            int codNota;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                int codProduto = ProdutoComEstoque(db, "Calcario 1t");
                var natureza = db.TAB_NaturezaOperacao.Add(new TAB_NaturezaOperacao { Descricao = "Venda de mercadorias" });
                db.SaveChanges();
                // The invoice goes to BancoERP.CodClienteComRegra under a new operation nature.
                // codNota is what the report's filter selects.
                var nota = db.TAB_Notas.Add(new TAB_Notas { NumeroNota = 9501, Situacao = "N", CodClientes = BancoERP.CodClienteComRegra, CodEmpresas = BancoERP.CodEmpresa, CodNaturezaOperacao = natureza.Cod, DataEmissao = DateTime.Today.AddDays(-60) });
                db.SaveChanges();
                codNota = nota.Cod;
                // 2 × 95 = 190 keeps the total in line with the quantity and the unit price.
                db.TAB_NotasItens.Add(new TAB_NotasItens { CodNotas = codNota, CodProdutos = codProduto, QuantidadeLiquida = 2m, ValorUnitario = 95m, ValorTotal = 190m });
                db.SaveChanges();
            }

            string pdf;
            // The report is built in process, not over HTTP. ISO-8859-1 maps each byte to one
            // char, so the PDF's text operators stay searchable as a string.
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                pdf = Encoding.GetEncoding("ISO-8859-1").GetString(new OrdemEntrega(null, db).GerarBytes(new MV_FiltrosOrdemEntrega { CodNotas = codNota, CodEmpresas = BancoERP.CodEmpresa.ToString() }));

            // The items' rows (text lines of the viewer's PDF, cells joined by " | ") give the place
            var item = Regex.Matches(pdf, @"\(([^\n]*)\) Tj").Cast<Match>().Select(m => m.Groups[1].Value).Single(l => l.Contains("| Calcario 1t |"));
            // Separators on both sides make the match a whole cell equal to Local, not part of a
            // longer text.
            Assert.Contains("| " + Local + " |", item);
        }
    }
}
