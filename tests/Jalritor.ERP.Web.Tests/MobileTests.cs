/*
 * Calls the mobile app's read and write routes on the shared host, each with the mobile bearer
 * token, and checks the JSON they return against rows in the ERP database. Several tests read data
 * the collection's fixture already holds, referenced through BancoERP's constants. The two that
 * need rows of their own add them through DataBaseEntities and remove them in a finally block, so
 * the other tests sharing the database keep seeing the same data. Post and Get build the request,
 * attach TokenMobile and block on the answer, and Corpo reads the answer body as text.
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
    /// Through the started host over HTTP, on the ERP's database: the mobile app's invoices with
    /// their payments, the pre-sale's price tables and the product barcodes.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class MobileTests
    {
        readonly HttpClient client;

        public MobileTests(ServidorApi servidor) { client = servidor.Host.Client; }

        /// <summary>
        /// Serializes corpo with JObject.ToString and posts it as UTF-8 JSON. .Result blocks until
        /// the host answers.
        /// </summary>
        HttpResponseMessage Post(string url, JObject corpo)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Post, url) { Content = new StringContent(corpo.ToString(), System.Text.Encoding.UTF8, "application/json") };
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", BancoERP.TokenMobile);
            return client.SendAsync(pedido).Result;
        }

        HttpResponseMessage Get(string url)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Get, url);
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", BancoERP.TokenMobile);
            return client.SendAsync(pedido).Result;
        }

        /// <summary>
        /// Reads the body synchronously, so assertions can compare it as a string or parse it.
        /// </summary>
        static string Corpo(HttpResponseMessage r) => r.Content.ReadAsStringAsync().Result;

        [Fact]
        public void Invoices_TheSellersOnesWithTheirPaymentsOnce()
        {
            // The seven-day window holds the fixture's invoice 9001.
            var r = Get("api/v2/NotasMobile?diasPermanencia=7");

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // The invoice of seller 2 is not the user's
            var nota = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal(9001, (long)nota["Numero"]);
            // (2 freight - 6 discount + 4 x 10) / 4
            Assert.Equal(9m, (decimal)Assert.Single((JArray)nota["Itens"])["ValorUnitario"]);

            // The slip's form and the card's title are not sent again; a form without a date takes the issue date
            var pagamentos = (JArray)nota["FormasPagamento"];
            // The sequence is compared position by position: cash, then card, then slip.
            Assert.Equal(new[] { "Dinheiro", "Cartão", "Boleto" }, pagamentos.Select(p => (string)p["FormaPagamento"]));
            // The first form's date is three days back.
            Assert.Equal(DateTime.Today.AddDays(-3), (DateTime)pagamentos[0]["Data"]);
            // The bank name and number come with the cash form; NumeroBanco is compared as text.
            Assert.Equal("Banco do Brasil", (string)pagamentos[0]["Banco"]);
            Assert.Equal("1", (string)pagamentos[0]["NumeroBanco"]);
            Assert.Equal("Visa", (string)pagamentos[1]["BandeiraCartao"]);
            // The slip form carries the fixture's digitable line, and its date is its due date
            // thirty days ahead.
            Assert.Equal(BancoERP.LinhaDigitavelBoleto, (string)pagamentos[2]["Boleto"]);
            Assert.Equal(DateTime.Today.AddDays(30), (DateTime)pagamentos[2]["Data"]);
            // The forms add up to 36, the invoice total behind the unit price above: 4 x 10 + 2 -
            // 6 = 36.
            Assert.Equal(36m, pagamentos.Sum(p => (decimal)p["Valor"]));
        }

        /// <summary>
        /// An invoice of the seller's customer with an item of no quantity (twenty days ago, out of
        /// the other tests' windows): the v1 and v2 lists answer it, the item at its unit price.
        /// </summary>
        [Fact]
        public void Invoices_AnItemOfNoQuantity_KeepsItsUnitPrice()
        {
            int codNota;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // Seller 1 and the fixture's customer make this invoice one the token's lists
                // return, like invoice 9001.
                var nota = db.TAB_Notas.Add(new TAB_Notas { NumeroNota = 9004, Situacao = "N", CodClientes = db.TAB_Clientes.Single(c => c.Descricao == "Fazenda Boa Vista").Cod, CodVendedor = 1, CodEmpresas = BancoERP.CodEmpresa, CodNaturezaOperacao = 1, DataEmissao = DateTime.Today.AddDays(-20) });
                db.SaveChanges();
                // The invoice is saved before its item so its Cod can be the item's CodNotas. The
                // same code drives the cleanup.
                codNota = nota.Cod;
                // Min picks one product when several share the description. With quantity 0, unit
                // price 7 and freight 1, the expected 7 shows the freight is left out of the unit
                // price.
                db.TAB_NotasItens.Add(new TAB_NotasItens { CodNotas = codNota, CodProdutos = db.TAB_Produtos.Where(p => p.Descricao == "Semente de Soja").Min(p => p.Cod), QuantidadeLiquida = 0m, ValorUnitario = 7m, ValorFrete = 1m });
                db.SaveChanges();
            }
            try
            {
                // Both list versions are checked with the same window and the same expectation.
                foreach (var url in new[] { "api/NotasMobile?diasPermanencia=30", "api/v2/NotasMobile?diasPermanencia=30" })
                {
                    var r = Get(url);

                    // The message carries the URL and the body, so a failure shows which version
                    // answered what.
                    Assert.True(r.StatusCode == HttpStatusCode.OK, url + ": " + Corpo(r));
                    // Invoice 9004 is picked out of whatever else the window returns, and its item
                    // list must hold exactly one entry.
                    var item = Assert.Single((JArray)JArray.Parse(Corpo(r)).Single(n => (long)n["Numero"] == 9004)["Itens"]);
                    Assert.Equal(7m, (decimal)item["ValorUnitario"]);
                }
            }
            finally
            {
                // This runs even when an assertion fails, so invoice 9004 never reaches later
                // tests on the shared database.
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    // The items, matched by the saved code, go out in the same SaveChanges as
                    // their invoice.
                    db.TAB_NotasItens.RemoveRange(db.TAB_NotasItens.Where(i => i.CodNotas == codNota));
                    db.TAB_Notas.Remove(db.TAB_Notas.Single(n => n.Cod == codNota));
                    db.SaveChanges();
                }
            }
        }

        /// <summary>
        /// The v1 titles since a sync two days ago: one paid yesterday with no payment row, and one
        /// with two payments made yesterday; each comes once.
        /// </summary>
        [Fact]
        public void TitlesV1_SinceTheLastSync_EachChangedTitleOnce()
        {
            int[] codigos;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                int codFazenda = db.TAB_Clientes.Single(c => c.Descricao == "Fazenda Boa Vista").Cod;
                // Title 9101 is fully paid yesterday through DataPagamento alone, with no payment
                // rows.
                var semPagamentos = db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = "9101", Sequencia = 1, CodEmpresas = BancoERP.CodEmpresa, CodVendedores = 1, CodClientes = codFazenda, Valor = 30m, ValorPago = 30m, DataPagamento = DateTime.Today.AddDays(-1) });
                // Title 9102 is half paid, and its only change comes from the two payment rows
                // below, created yesterday: 5 + 15 = 20, its ValorPago.
                var doisPagamentos = db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = "9102", Sequencia = 1, CodEmpresas = BancoERP.CodEmpresa, CodVendedores = 1, CodClientes = codFazenda, Valor = 40m, ValorPago = 20m });
                db.SaveChanges();
                codigos = new[] { semPagamentos.Cod, doisPagamentos.Cod };
                db.TAB_FinanceiroTitulosPagamentos.Add(new TAB_FinanceiroTitulosPagamentos { CodFinanceiroTitulos = doisPagamentos.Cod, Valor = 5m, DataCriacao = DateTime.Today.AddDays(-1) });
                db.TAB_FinanceiroTitulosPagamentos.Add(new TAB_FinanceiroTitulosPagamentos { CodFinanceiroTitulos = doisPagamentos.Cod, Valor = 15m, DataCriacao = DateTime.Today.AddDays(-1) });
                db.SaveChanges();
            }
            try
            {
                // The last sync is two days back, in yyyy-MM-dd, so both of yesterday's changes
                // come after it.
                var r = Get("api/FinanceiroTitulosMobile?dataUltimaSincronizacao=" + DateTime.Today.AddDays(-2).ToString("yyyy-MM-dd"));

                Assert.True(r.StatusCode == HttpStatusCode.OK, Corpo(r));
                // Only numbers starting with 91 are compared, which leaves out fixture titles the
                // window also returns. 9102 appearing once shows its two payment rows do not
                // duplicate it.
                Assert.Equal(new[] { "9101", "9102" }, JArray.Parse(Corpo(r)).Select(t => (string)t["Numero"]).Where(n => n.StartsWith("91")).OrderBy(n => n));
            }
            finally
            {
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    // CodFinanceiroTitulos is nullable, so ?? 0 gives Contains a plain int.
                    // Payments are removed together with their titles.
                    db.TAB_FinanceiroTitulosPagamentos.RemoveRange(db.TAB_FinanceiroTitulosPagamentos.Where(p => codigos.Contains(p.CodFinanceiroTitulos ?? 0)));
                    db.TAB_FinanceiroTitulos.RemoveRange(db.TAB_FinanceiroTitulos.Where(t => codigos.Contains(t.Cod)));
                    db.SaveChanges();
                }
            }
        }

        [Fact]
        public void InvoicesV3_OfTheWindow_NeedTheInstallationsCustomerCodeForTheirFiles()
        {
            // The two windows count days back from today: 1 to 0 finds nothing, while 7 to 0
            // reaches the invoices of three days ago.
            var ontem = Get("api/v3/NotasMobile?diaInicio=1&diaFim=0");
            var semana = Get("api/v3/NotasMobile?diaInicio=7&diaFim=0");

            Assert.Equal(HttpStatusCode.OK, ontem.StatusCode);
            // With nothing in the short window, the route answers an empty array with 200.
            Assert.Empty(JArray.Parse(Corpo(ontem)));
            // The invoices of three days ago are found; their files' folder is the installation's,
            // whose customer code the host's connection file does not hold
            Assert.Equal(HttpStatusCode.BadRequest, semana.StatusCode);
            Assert.Contains("Código do Cliente não informado", Corpo(semana));
        }

        [Fact]
        public void InvoiceSignature_SavedForTheTokensUser_AndTheSameDocumentNotTwice()
        {
            // Documento together with CodNota is what the duplicate check compares, going by its
            // message. CodMobile is echoed back.
            var assinatura = new JObject { ["CodMobile"] = 77, ["CodNota"] = BancoERP.CodNotaCancelada, ["Assinado"] = true, ["Documento"] = 1 };

            var gravada = Post("api/NotasAssinaturasMobile", assinatura);
            // The identical body again meets the row stored by the first post.
            var repetida = Post("api/NotasAssinaturasMobile", assinatura);

            Assert.Equal(HttpStatusCode.OK, gravada.StatusCode);
            var retorno = JObject.Parse(Corpo(gravada));
            // Cod, CodUsuario and DataAssinatura are all filled in by the host; none of them is in
            // the body.
            Assert.True((int)retorno["Cod"] > 0);
            Assert.Equal(77, (int)retorno["CodMobile"]);
            Assert.NotNull((int?)retorno["CodUsuario"]);
            Assert.NotNull((DateTime?)retorno["DataAssinatura"]);
            Assert.Equal(HttpStatusCode.BadRequest, repetida.StatusCode);
            Assert.Contains("Assinatura para essa nota e documento já cadastrada.", Corpo(repetida));
        }

        [Fact]
        public void InvoiceSignatureAndFile_OfAnUnknownInvoice_AnswerNothing()
        {
            // 987654 is expected to name no invoice. Both routes answer 200 with a JSON null body
            // rather than an error.
            var assinatura = Post("api/NotasAssinaturasMobile", new JObject { ["CodMobile"] = 5, ["CodNota"] = 987654, ["Assinado"] = true, ["Documento"] = 2 });
            var arquivo = Post("api/NotasArquivosMobile", new JObject { ["CodMobile"] = 6, ["CodNota"] = 987654, ["Descricao"] = "Canhoto", ["NomeArquivo"] = "canhoto.jpg" });

            Assert.Equal(HttpStatusCode.OK, assinatura.StatusCode);
            Assert.Equal("null", Corpo(assinatura));
            Assert.Equal(HttpStatusCode.OK, arquivo.StatusCode);
            Assert.Equal("null", Corpo(arquivo));
        }

        [Fact]
        public void PreSalePrices_TheCompanysSlotsWithoutTheInactiveTable()
        {
            // codCliente=0 names no customer, so the company's configurator slots come back.
            var r = Get("api/PrevendaConfiguradorPrecoMobile?codEmpresa=" + BancoERP.CodEmpresa + "&codCliente=0");

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var precos = JObject.Parse(Corpo(r));
            Assert.Equal(BancoERP.CodTabelaAtacado, (int)precos["CodTabelaPreco1"]);
            Assert.Equal(BancoERP.CodTabelaVarejo, (int)precos["CodTabelaPreco2"]);
            // A 0 in a slot means no table.
            Assert.Equal(0, (int)precos["CodTabelaPreco3"]);
            Assert.Equal(BancoERP.CodTabelaVarejo, (int)precos["CodTabelaPrecoMinimo"]);
            Assert.Equal(BancoERP.CodTabelaAtacado, (int)precos["CodTabelaPrecoInclusaoAutomaticaProdutos"]);
        }

        [Fact]
        public void PreSalePrices_TheTablesOfTheCustomersRule()
        {
            // A customer with a rule gets the rule's tables: slot 1 is CodTabelaVarejo and slot 2
            // is empty.
            var r = Get("api/PrevendaConfiguradorPrecoMobile?codEmpresa=" + BancoERP.CodEmpresa + "&codCliente=" + BancoERP.CodClienteComRegra);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var precos = JObject.Parse(Corpo(r));
            Assert.Equal(BancoERP.CodTabelaVarejo, (int)precos["CodTabelaPreco1"]);
            Assert.Equal(0, (int)precos["CodTabelaPreco2"]);
            Assert.Equal(BancoERP.CodTabelaVarejo, (int)precos["CodTabelaPrecoMinimo"]);
        }

        [Fact]
        public void PreSalePrices_CompanyWithoutConfigurator_IsRefused()
        {
            // Company 999 is expected to have no configurator; the 400 names it in the message.
            var r = Get("api/PrevendaConfiguradorPrecoMobile?codEmpresa=999&codCliente=0");

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("Configurador de preços da pré-venda não cadastrado para a empresa 999.", Corpo(r));
        }

        [Fact]
        public void Barcodes_ProductAndGridOnesNotTheInternal_SinceTheLastSync()
        {
            // Without dataUltimaSincronizacao every barcode is listed; with it, only those changed
            // in the last five days.
            var todos = Get("api/ProdutosCodigoBarrasMobile");
            var desde = Get("api/ProdutosCodigoBarrasMobile?dataUltimaSincronizacao=" + DateTime.Today.AddDays(-5).ToString("yyyy-MM-dd"));

            Assert.Equal(HttpStatusCode.OK, todos.StatusCode);
            // Ordered by length: the 13-digit code, then the 14-digit one. No other barcode may be
            // in the list.
            Assert.Equal(new[] { "7891000100103", "17891000100100" }, JArray.Parse(Corpo(todos)).Select(c => (string)c["CodigoBarra"]).OrderBy(c => c.Length));
            Assert.Equal(HttpStatusCode.OK, desde.StatusCode);
            var alterado = Assert.Single(JArray.Parse(Corpo(desde)));
            Assert.Equal("17891000100100", (string)alterado["CodigoBarra"]);
            // The changed code comes back with Tipo 1.
            Assert.Equal(1, (int)alterado["Tipo"]);
        }
    }
}
