/*
 * Checks the agrochemical makers' feeds and the sell-out stock against one shared data set. A
 * static Lazy runs Criar once for all test instances; the constructor forces it, and the codes
 * Criar stores in static fields are what every test reads. Most tests call a maker's route with a
 * Bearer token through Enviar and Linhas. Others run the Corteva class's SQL directly through
 * Consulta, bypassing HTTP, so the two can be compared on the same rows. The sell-out test posts
 * an informed stock and then reads it both through the API and in the
 * AcompanhamentoEstoquesClientes report, whose WORD output is parsed by regular expressions.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.ApiControllers;
using Jalritor.ERP.Dominio.Integracoes.Implanta;
using Jalritor.ERP.Dominio.Relatorios.SellOut.AcompanhamentoEstoquesClientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP, on the ERP's database that 001 makes (an ordinary client,
    /// code 0, so Corteva's and Basf's routes read 001's views): the agrochemical makers' feeds and
    /// the sell-out stock, over a company of their own, a farm that bought each maker's products
    /// in November (the Corteva item in two lots), the Kardex and stock of the lots and an order, and
    /// the Syngenta product again in October from a salesperson. The Corteva class's own queries
    /// (client 12327's) run on the same rows.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class ImplantaApiTests
    {
        /// <summary>
        /// Criar stores each of these in TAB_TokenAPI under its maker's API type; Corteva's routes
        /// use BancoERP.TokenCorteva instead.
        /// </summary>
        const string TokenBasf = "6e1f0b42-basf", TokenRalsarex = "2c7d9a15-ralsarex", TokenSyngenta = "8b3e6c20-syngenta";
        /// <summary>
        /// Appended after the company code in the routes. It covers November only, so the October
        /// note stays outside every feed that takes this period.
        /// </summary>
        const string Periodo = "/2026-11-01/2026-11-30";
        // Made once; a failed set-up fails each test without being repeated
        static readonly Lazy<bool> dados = new Lazy<bool>(Criar);
        /// <summary>
        /// These are static because xUnit builds a new instance for each test while Criar runs only
        /// once.
        /// </summary>
        static int codEmpresa, codFazenda, codProdutoCorteva, codProdutoBasf, codProdutoSyngenta, codFornecedorCorteva, codVendedor;

        readonly HttpClient client;

        public ImplantaApiTests(ServidorApi servidor)
        {
            client = servidor.Host.Client;
            Assert.True(dados.Value);
        }

        // Each maker (TipoFornecedorAgrotoxico) a supplier of one product: Corteva 1, Basf 2, Ralsarex 9, Syngenta 8
        static bool Criar()
        {
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // The IBGE code 4306106 comes back as muni_cli in the Basf clients feed.
                var cidade = db.TAB_Cidades.Add(new TAB_Cidades { Descricao = "Cruz Alta", Estado = "RS", CodCidadeIBGE = 4306106, CodEstadoIBGE = 43 });
                db.SaveChanges();
                var empresa = db.TAB_Empresas.Add(new TAB_Empresas { Descricao = "Revenda Implanta", RazaoSocial = "Revenda Implanta Ltda", CNPJ = "11444777000161", CodCidades = cidade.Cod, Ativo = true });
                // The farm is a natural person (TipoPessoa false) with a CPF, which the clients
                // feeds return in cnpj_cli.
                var fazenda = db.TAB_Clientes.Add(new TAB_Clientes { Cod = 9301, Descricao = "Fazenda Implanta", CPF = "52998224725", TipoPessoa = false, Cliente = true, Ativo = true, CodCidades = cidade.Cod });
                var grupo = db.TAB_ProdutosGrupos.Add(new TAB_ProdutosGrupos { Descricao = "Defensivos", Familia = "02" });
                var natureza = db.TAB_NaturezaOperacao.Add(new TAB_NaturezaOperacao { Descricao = "Venda Implanta", Tipo = true, VendaMercadorias = true, FinalidadeNFe = 1 });
                db.SaveChanges();
                codEmpresa = empresa.Cod;
                codFazenda = fazenda.Cod;
                // The integration flags are set by SQL on the saved nature: Corteva, Basf and
                // Ralsarex only. No Syngenta flag is set.
                db.Database.ExecuteSqlCommand("UPDATE TAB_NaturezaOperacao SET IntegrarCorteva = 1, IntegrarBasf = 1, IntegrarRalsarex = 1 WHERE Cod = @cod", new SqlParameter("@cod", natureza.Cod));

                // This note holds the four November items; it is saved together with the order at
                // the next SaveChanges.
                var nota = db.TAB_Notas.Add(new TAB_Notas { NumeroNota = 8801, Serie = "1", Modelo = "55", Situacao = "N", Tipo = true, CodEmpresas = codEmpresa, CodClientes = codFazenda, CodNaturezaOperacao = natureza.Cod, DataEmissao = new DateTime(2026, 11, 10) });
                // An order of a status counting in the available stock (status 2 never counts)
                const int status = 9305;
                // IDENTITY_INSERT lets the status take the fixed code 9305. Disponivel = 1 is what
                // the stock test's 20 - 3 = 17 relies on.
                db.Database.ExecuteSqlCommand("SET IDENTITY_INSERT TAB_PedidosStatus ON; INSERT INTO TAB_PedidosStatus (Cod, Descricao, Disponivel) VALUES (@cod, 'Aberto Implanta', 1); SET IDENTITY_INSERT TAB_PedidosStatus OFF", new SqlParameter("@cod", status));
                // The order's number and day are what the Ralsarex sales-order test reads back.
                var pedido = db.TAB_Pedidos.Add(new TAB_Pedidos { Cod = 9302, Numero = 9302, Tipo = "V", Situacao = "N", Status = status, CodEmpresas = codEmpresa, CodClientes = codFazenda, CodNaturezaOperacao = natureza.Cod, Data = new DateTime(2026, 11, 12), DataCriacao = new DateTime(2026, 11, 12) });
                db.SaveChanges();
                // The counter is incremented before each use, so the four order items are numbered
                // 1 to 4.
                int itemPedido = 0;
                // tipo drives the supplier's code (9311, 9312, 9319, 9318), its CNPJ text and the
                // lot name "L" + tipo (for example L8 for Syngenta).
                foreach (var (maker, tipo) in new[] { ("Corteva", 1), ("Basf", 2), ("Ralsarex", 9), ("Syngenta", 8) })
                {
                    var fornecedor = db.TAB_Clientes.Add(new TAB_Clientes { Cod = 9310 + tipo, Descricao = maker, CNPJ = "0" + tipo, TipoPessoa = true, Fornecedor = true, Ativo = true, CodCidades = cidade.Cod });
                    var produto = db.TAB_Produtos.Add(new TAB_Produtos { Descricao = "Defensivo " + maker, UnidadeVenda = "LT", CodProdutosGrupos = grupo.Cod, Ativo = true });
                    // This save assigns fornecedor.Cod and produto.Cod before the raw SQL insert
                    // and the links that follow.
                    db.SaveChanges();
                    // Maps the supplier to its maker type in the views configuration, which ties
                    // each product to one maker through TAB_ProdutosFornecedores.
                    db.Database.ExecuteSqlCommand("INSERT INTO TAB_ConfiguracaoIntegracaoFornecedoresViews (CodClientes, Tipo) VALUES (@cli, @tipo)", new SqlParameter("@cli", fornecedor.Cod), new SqlParameter("@tipo", tipo));
                    db.TAB_ProdutosFornecedores.Add(new TAB_ProdutosFornecedores { CodClientes = fornecedor.Cod, CodProdutos = produto.Cod, CodUsuarios = 1 });
                    // Each item is 10 units at 5 each, for 50; only the Corteva test reads the
                    // ICMS of 6.
                    var item = db.TAB_NotasItens.Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = produto.Cod, CFOP = "5.102", QuantidadeLiquida = 10m, ValorUnitario = 5m, ValorTotal = 50m, ValorICM = 6m });
                    // Each product is ordered 3 times, and that order is subtracted from the
                    // available stock.
                    db.TAB_PedidosItens.Add(new TAB_PedidosItens { CodPedidos = pedido.Cod, Item = ++itemPedido, CodProdutos = produto.Cod, Quantidade = 3m, ValorUnidade = 5m, ValorTotal = 15m });
                    // 30 in on the 5th, the 10 sold out on the 10th
                    foreach (var (dia, saldo) in new[] { (5, 30m), (10, 20m) })
                        db.TAB_Kardex.Add(new TAB_Kardex { CodEmpresas = codEmpresa, CodClientes = 0, CodProdutos = produto.Cod, TipoEstoque = 1, Lote = "L" + tipo, Data = new DateTime(2026, 11, dia), EstoqueAtual = saldo, CustoMedio = 4m });
                    // The current stock of 20 equals the last Kardex balance and is what
                    // Syngenta's EstoqueGeral reports.
                    db.TAB_ProdutosEstoque.Add(new TAB_ProdutosEstoque { CodEmpresas = codEmpresa, CodClientes = 0, CodProdutos = produto.Cod, TipoEstoque = 1, Lote = "L" + tipo, EstoqueAtual = 20m });
                    db.SaveChanges();
                    // Only the Corteva item is split into lots: 6 in L1 and 4 in L1B, which
                    // together make its 10 units.
                    if (tipo == 1)
                    {
                        codProdutoCorteva = produto.Cod;
                        codFornecedorCorteva = fornecedor.Cod;
                        db.TAB_NotasItensLote.Add(new TAB_NotasItensLote { Cod = 9303, CodNotasItens = item.Cod, Lote = "L1", Quantidade = 6m });
                        db.TAB_NotasItensLote.Add(new TAB_NotasItensLote { Cod = 9304, CodNotasItens = item.Cod, Lote = "L1B", Quantidade = 4m });
                    }
                    if (tipo == 2)
                        codProdutoBasf = produto.Cod;
                    if (tipo == 8)
                        codProdutoSyngenta = produto.Cod;
                }
                var vendedor = db.TAB_Funcionarios.Add(new TAB_Funcionarios { Descricao = "Vendedor Implanta" });
                db.SaveChanges();
                codVendedor = vendedor.Cod;
                // Dated October, this note falls outside Periodo. It is the only note with a
                // salesperson.
                var outubro = db.TAB_Notas.Add(new TAB_Notas { NumeroNota = 8701, Serie = "1", Modelo = "55", Situacao = "N", Tipo = true, CodEmpresas = codEmpresa, CodClientes = codFazenda, CodNaturezaOperacao = natureza.Cod, CodVendedor = codVendedor, DataEmissao = new DateTime(2026, 10, 20) });
                db.SaveChanges();
                // These 2 Syngenta units appear in neither November total.
                db.TAB_NotasItens.Add(new TAB_NotasItens { CodNotas = outubro.Cod, CodProdutos = codProdutoSyngenta, CFOP = "5.102", QuantidadeLiquida = 2m, ValorUnitario = 5m, ValorTotal = 10m });
                db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = 1, TipoAPI = TipoAPI.Integracao_Basf, Token = TokenBasf });
                db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = 1, TipoAPI = TipoAPI.Integracao_Ralsarex, Token = TokenRalsarex });
                db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = 1, TipoAPI = TipoAPI.Integracao_Syngenta, Token = TokenSyngenta });
                db.SaveChanges();
            }
            // The constructor asserts this value, so a normal return lets each test proceed.
            return true;
        }

        /// <summary>
        /// The JSON body is optional; every request carries the given Bearer token, and the call
        /// blocks on .Result.
        /// </summary>
        HttpResponseMessage Enviar(HttpMethod metodo, string url, string token, JObject corpo = null)
        {
            var pedido = new HttpRequestMessage(metodo, url);
            if (corpo != null)
                pedido.Content = new StringContent(corpo.ToString(), Encoding.UTF8, "application/json");
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
            return client.SendAsync(pedido).Result;
        }

        // The feeds answer the JSON text of their rows
        JArray Linhas(string url, string token)
        {
            var r = Enviar(HttpMethod.Get, url, token);
            string corpo = r.Content.ReadAsStringAsync().Result;
            // The body is part of the failure message, so a rejected route shows why.
            Assert.True(r.StatusCode == HttpStatusCode.OK, url + ": " + corpo);
            // If the body is a JSON string holding JSON text, the first parse yields that string
            // and its ToString gives the raw text. If the body is already an array, ToString
            // yields it formatted. Either way the second parse gets an array.
            return JArray.Parse(JToken.Parse(corpo).ToString());
        }

        // A query of a maker's class, as its route runs it for the client the class serves
        static DataTable Consulta(string sql)
        {
            var tabela = new DataTable();
            // This goes straight to the database on the ERP connection, with no token and no
            // route.
            using (var adapter = new SqlDataAdapter(sql, BancoERP.ConexaoERP)) adapter.Fill(tabela);
            return tabela;
        }

        [Fact]
        public void Invoice_OfAnOrdinaryClient_TheMakersItemsByLot()
        {
            var linhas = Linhas("api/corteva/sendInvoice/" + codEmpresa + Periodo, BancoERP.TokenCorteva);

            // the item's ICMS of 6 shared by the lots' 6 and 4 of its 10
            Assert.Equal(new[] { "L1:6.0:3.6", "L1B:4.0:2.4" }, linhas.Select(l => (string)l["lote_ivn"] + ":" + ((decimal)l["qtde_ivn"]).ToString("0.0", CultureInfo.InvariantCulture) + ":" + ((decimal)l["trib_ivn"]).ToString("0.0", CultureInfo.InvariantCulture)).OrderBy(x => x));
            Assert.All(linhas, l => Assert.Equal("8801", (string)l["nume_ven"]));
            // codi_fab is the Corteva supplier's own code, 9311.
            Assert.All(linhas, l => Assert.Equal(codFornecedorCorteva.ToString(), (string)l["codi_fab"]));
            Assert.All(linhas, l => Assert.Null(l["data_filtro"]));
        }

        [Fact]
        public void Billing_TheMonthsSalesOfTheCompany()
        {
            // The month's sales come back as a single row.
            var mes = Assert.Single(Linhas("api/basf/sendBilling/" + codEmpresa + Periodo, TokenBasf));

            Assert.Equal(11, (int)mes["mes_ven"]);
            // The CFOP "5.102" is returned without its dot.
            Assert.Equal("5102", (string)mes["cfop_ven"]);
            // 200 matches the four November items' 50 each; the October note is outside the
            // period.
            Assert.Equal(200m, (decimal)mes["volu_ven"]);
        }

        [Fact]
        public void Stock_OfAnOrdinaryClient_EachDaysBalanceOfTheLot()
        {
            // The eight days from the 4th to the 11th.
            var linhas = Linhas("api/corteva/sendStock/" + codEmpresa + "/2026-11-04/2026-11-11", BancoERP.TokenCorteva);

            // ToDictionary would throw on a repeated date, so this also proves there is one row
            // per day.
            var saldos = linhas.ToDictionary(l => (string)l["date_pro"], l => (decimal)l["qtde_pro"]);
            // Day 4 comes before any Kardex row and gives 0; the 5th to the 9th carry 30; the 10th
            // and 11th carry 20.
            Assert.Equal(new[] { 0m, 30m, 30m, 30m, 30m, 30m, 20m, 20m }, saldos.OrderBy(s => s.Key).Select(s => s.Value));
            // The stock less the order's 3
            Assert.All(linhas, l => Assert.Equal(17m, (decimal)l["qtdi_pro"]));
            // The company code is passed as text, and the resulting SQL runs directly on the same
            // data.
            var corteva = Consulta(Corteva.Stock(codEmpresa.ToString(), new DateTime(2026, 11, 4), new DateTime(2026, 11, 11))).Rows.Cast<DataRow>();
            // Both the route and the class query give the same day-by-day balances, in date order.
            Assert.Equal(saldos.OrderBy(s => s.Key).Select(s => (s.Key, s.Value)), corteva.Select(l => ((string)l["date_pro"], (decimal)l["qtde_pro"])));
        }

        /// <summary>
        /// Corteva's own invoice query for another dealer holds none of this dealer's notes.
        /// </summary>
        [Fact]
        public void CortevaInvoice_OfAnotherDealer_NoneOfThisDealersNotes()
        {
            int outra;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // The new company shares the first company's city but has no notes.
                var empresa = db.TAB_Empresas.Add(new TAB_Empresas { Descricao = "Outra Revenda", RazaoSocial = "Outra Revenda Ltda", CNPJ = "04252011000110", CodCidades = db.TAB_Empresas.Find(codEmpresa).CodCidades, Ativo = true });
                db.SaveChanges();
                outra = empresa.Cod;
            }

            // The 2 rows are the Corteva item's two lots, L1 and L1B.
            Assert.Equal(2, Consulta(Corteva.Invoice(codEmpresa.ToString(), new DateTime(2026, 11, 1), new DateTime(2026, 11, 30))).Rows.Count);
            Assert.Empty(Consulta(Corteva.Invoice(outra.ToString(), new DateTime(2026, 11, 1), new DateTime(2026, 11, 30))).Rows);
        }

        /// <summary>
        /// Corteva's own stock query for a product whose Kardex rows have no lot (in a company of
        /// its own): the lot's balance of each day, not zero.
        /// </summary>
        [Fact]
        public void CortevaStock_OfAProductWithoutLot_EachDaysBalance()
        {
            int empresaSemLote;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // A separate company keeps these lot-less Kardex rows apart from the L1 balances
                // of the main company.
                var empresa = db.TAB_Empresas.Add(new TAB_Empresas { Descricao = "Revenda sem Lote", RazaoSocial = "Revenda sem Lote Ltda", CNPJ = "27865757000102", CodCidades = db.TAB_Empresas.Find(codEmpresa).CodCidades, Ativo = true });
                db.SaveChanges();
                empresaSemLote = empresa.Cod;
                foreach (var (dia, saldo) in new[] { (5, 12m), (10, 9m) })
                    db.TAB_Kardex.Add(new TAB_Kardex { CodEmpresas = empresaSemLote, CodClientes = 0, CodProdutos = codProdutoCorteva, TipoEstoque = 1, Lote = null, Data = new DateTime(2026, 11, dia), EstoqueAtual = saldo });
                db.SaveChanges();
            }

            var linhas = Consulta(Corteva.Stock(empresaSemLote.ToString(), new DateTime(2026, 11, 4), new DateTime(2026, 11, 11))).Rows.Cast<DataRow>();

            // Like the lot case, day 4 is 0, the 5th to the 9th carry 12, and the 10th and 11th
            // carry 9.
            Assert.Equal(new[] { 0m, 12m, 12m, 12m, 12m, 12m, 9m, 9m }, linhas.OrderBy(l => (string)l["date_pro"]).Select(l => (decimal)l["qtde_pro"]));
            // The lot column stays DBNull rather than being filled with a value.
            Assert.All(linhas, l => Assert.Equal(DBNull.Value, l["lote_pro"]));
        }

        [Fact]
        public void Clients_OfAnOrdinaryClient_TheBuyersOfTheMakersProducts()
        {
            // Single proves the farm is the only buyer returned for the company.
            var corteva = Assert.Single(Linhas("api/corteva/sendCliAndProp/" + codEmpresa, BancoERP.TokenCorteva));
            var basf = Assert.Single(Linhas("api/basf/sendFinancialAndReceiving/" + codEmpresa, TokenBasf));

            Assert.Equal("52998224725", (string)corteva["cnpj_cli"]);
            Assert.Equal("52998224725", Assert.Single(Consulta(Corteva.CliAndProp(codEmpresa.ToString())).Rows.Cast<DataRow>())["cnpj_cli"]);
            // No state registration is set on the farm, and the feed returns ISENTO.
            Assert.Equal("ISENTO", (string)corteva["insc_cli"]);
            Assert.Equal(codFazenda.ToString(), (string)basf["codi_cli"]);
            Assert.Equal("4306106", (string)basf["muni_cli"]);
        }

        [Fact]
        public void SalesOrder_TheOrderedItemsOfTheMakersProducts()
        {
            // Only one of the four order items belongs to Ralsarex's product.
            var item = Assert.Single(Linhas("api/ralsarex/sendSalesOrder/" + codEmpresa + Periodo, TokenRalsarex));

            Assert.Equal("9302", (string)item["nume_ped"]);
            Assert.Equal("2026-11-12", (string)item["data_ped"]);
            Assert.Equal(3m, (decimal)item["qtde_ped"]);
        }

        [Fact]
        public void Syngenta_Stock_TheLotsBalanceOnEachDayWithAMovement()
        {
            var linhas = Linhas("api/syngenta/sendStock/" + codEmpresa + Periodo, TokenSyngenta);

            // Only the days with a Kardex row appear, the 5th and the 10th, with 30 and 20.
            Assert.Equal(new[] { 30m, 20m }, linhas.OrderBy(l => (DateTime)l["Data"]).Select(l => (decimal)l["EstoqueAtual"]));
            Assert.All(linhas, l => Assert.Equal("L8", (string)l["lote"]));
            // EstoqueGeral matches the 20 in TAB_ProdutosEstoque.
            Assert.All(linhas, l => Assert.Equal(20m, (decimal)l["EstoqueGeral"]));
        }

        [Fact]
        public void SellOut_TheInformedStockBesideThePurchases_InTheApiAndTheReport()
        {
            // The portal-client token records an informed stock of 7.5 for the farm and the Basf
            // product; its status is checked after the read.
            var gravado = Enviar(HttpMethod.Post, "api/ProdutosEstoqueClientesSellOut", BancoERP.TokenPortalCliente, new JObject { ["CodClientes"] = codFazenda, ["CodProdutos"] = codProdutoBasf, ["Quantidade"] = 7.5m });
            var r = Enviar(HttpMethod.Get, "api/ProdutosEstoqueClientesSellOut?codigosClientes=" + codFazenda, BancoERP.TokenPortalCliente);

            Assert.Equal(HttpStatusCode.OK, gravado.StatusCode);
            string corpo = r.Content.ReadAsStringAsync().Result;
            Assert.True(r.StatusCode == HttpStatusCode.OK, corpo);
            var produtos = JArray.Parse(corpo);
            var basf = produtos.Single(p => (int)p["CodProdutos"] == codProdutoBasf);
            // Compras and MinhasVendas are both the November item's 10 units.
            Assert.Equal(10m, (decimal)basf["Compras"]);
            Assert.Equal(10m, (decimal)basf["MinhasVendas"]);
            Assert.Equal(7.5m, (decimal)basf["EstoqueInformado"]);
            // The Corteva product had no informed stock posted, so its field is null.
            Assert.Null((decimal?)produtos.Single(p => (int)p["CodProdutos"] == codProdutoCorteva)["EstoqueInformado"]);

            string relatorio;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // The report runs in the setup company's session as user 1.
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = codEmpresa };
                // In WORD mode the report bytes are read as UTF-8 text with <tr> and <td> rows;
                // AgruparPorVendedor adds the salesperson columns listed below.
                var filtros = new FiltrosAcompanhamentoEstoquesClientes { CodProdutos = codProdutoBasf, DataInicial = new DateTime(2026, 11, 1), DataFinal = new DateTime(2026, 11, 30), AgruparPorVendedor = true, ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                filtros.CodClientes.Add(codFazenda);
                relatorio = Encoding.UTF8.GetString(new AcompanhamentoEstoquesClientes(null, db).GerarBytes(filtros));
            }
            // Fields: ..., CodVendedor, Vendedor, QuantidadeVendas, EstoqueInformado, DataEstoque, VendasApos
            var linha = Regex.Matches(relatorio, "<tr>(.*?)</tr>", RegexOptions.Singleline).Cast<Match>().Single(m => m.Value.Contains("Fazenda Implanta")).Groups[1].Value;
            var celulas = Regex.Matches(linha, "<td>(.*?)</td>").Cast<Match>().Select(m => m.Groups[1].Value).ToList();
            Assert.Equal("Defensivo Basf", celulas[1]);
            // Cell 9 is QuantidadeVendas. It is parsed in the current culture, the same culture
            // the report formats it in.
            Assert.Equal(10m, decimal.Parse(celulas[9], CultureInfo.CurrentCulture));
            Assert.Equal(7.5m, decimal.Parse(celulas[10], CultureInfo.CurrentCulture));

            // Grouped by client (the default): the client's salespersons of the product, its sales of the period
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = codEmpresa };
                // Without AgruparPorVendedor the report groups by client, so the column positions
                // differ from the first report.
                var filtros = new FiltrosAcompanhamentoEstoquesClientes { CodProdutos = codProdutoSyngenta, DataInicial = new DateTime(2026, 11, 1), DataFinal = new DateTime(2026, 11, 30), ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                filtros.CodClientes.Add(codFazenda);
                relatorio = Encoding.UTF8.GetString(new AcompanhamentoEstoquesClientes(null, db).GerarBytes(filtros));
            }
            // Fields: ..., CodVendedor, Vendedor, CodVendedores, Vendedores, QuantidadeVendas, ...
            linha = Regex.Matches(relatorio, "<tr>(.*?)</tr>", RegexOptions.Singleline).Cast<Match>().Single(m => m.Value.Contains("Fazenda Implanta")).Groups[1].Value;
            celulas = Regex.Matches(linha, "<td>(.*?)</td>").Cast<Match>().Select(m => m.Groups[1].Value).ToList();
            Assert.Equal("Defensivo Syngenta", celulas[1]);
            // CodVendedores joins the codes with ", ". The November note was created without
            // CodVendedor and the October note carries codVendedor, so both appear. Sorting
            // removes any dependence on their order.
            Assert.Equal(new[] { "0", codVendedor.ToString() }, celulas[9].Split(new[] { ", " }, StringSplitOptions.None).OrderBy(v => v));
            Assert.Contains("Vendedor Implanta", celulas[10]);
            // Only the 10 November units count; the October note's 2 fall outside the period.
            Assert.Equal(10m, decimal.Parse(celulas[11], CultureInfo.CurrentCulture));
        }
    }
}
