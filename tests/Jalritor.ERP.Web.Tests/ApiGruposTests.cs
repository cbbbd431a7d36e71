/*
 * Drives the started API host with bearer-token HTTP requests and checks status codes, JSON bodies
 * and, for one routine, the rows it leaves in the database. Enviar builds each request, attaching
 * a JSON body when one is given and always a Bearer header, then blocks on the response. Corpo
 * reads the body text the same blocking way. ExecutarRotinaSQL does the same for a body that is a
 * bare number. Most tests send one of BancoERP's tokens chosen for the group they target, and
 * paired tests show one action accepting good input and answering a rejected request with its
 * status and message.
 */
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using Jalritor.ERP.Dominio.ApiControllers.Calterio;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP, on the ERP's database: one action of each further group
    /// of controllers (mobile, PDV, agrochemical makers' feeds) with good input and with a request
    /// the code rejects.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class ApiGruposTests
    {
        /// <summary>
        /// Comes from the collection fixture's host, so every test in the collection talks to the
        /// same server and database.
        /// </summary>
        readonly HttpClient client;

        public ApiGruposTests(ServidorApi servidor) { client = servidor.Host.Client; }

        /// <summary>
        /// Builds one request per call because an HttpRequestMessage cannot be sent twice; the
        /// tests that post the same data twice call it twice.
        /// </summary>
        HttpResponseMessage Enviar(HttpMethod metodo, string url, string token, JObject corpo = null)
        {
            var pedido = new HttpRequestMessage(metodo, url);
            // GET requests pass no body, so Content stays unset instead of carrying an empty JSON
            // document.
            if (corpo != null)
                pedido.Content = new StringContent(corpo.ToString(), System.Text.Encoding.UTF8, "application/json");
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
            // Blocking on Result keeps the tests synchronous. SendAsync does not throw on 400 or
            // 500 answers, so callers can assert on refused requests.
            return client.SendAsync(pedido).Result;
        }

        static string Corpo(HttpResponseMessage r) => r.Content.ReadAsStringAsync().Result;

        [Fact]
        public void Mobile_StockTypes_TheSettingsFilledSlots()
        {
            var r = Enviar(HttpMethod.Get, "api/TipoEstoqueMobile", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // The array's order is what the assertions rely on: tipos[0] is code 1 and tipos[1] is
            // code 3.
            var tipos = JArray.Parse(Corpo(r));
            // Slot 2 is empty: the codes keep the slot numbers
            Assert.Equal(new[] { 1, 3 }, tipos.Select(t => (int)t["Cod"]));
            Assert.Equal("Em poder de terceiros", (string)tipos[1]["Descricao"]);
            Assert.False((bool)tipos[0]["ControlarCliente"]);
            Assert.True((bool)tipos[1]["ControlarCliente"]);
            Assert.True((bool)tipos[1]["ControlarGradeLote"]);
        }

        [Fact]
        public void Mobile_Customers_FirstSyncSendsTheSellersActiveOnes()
        {
            // An empty dataUltimaSincronizacao asks for a first sync; the one expected customer
            // shows that only the seller's active customers come back.
            var r = Enviar(HttpMethod.Get, "api/v4/ClientesMobile?dataUltimaSincronizacao=", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // Assert.Single both fails on zero or several customers and hands back the only
            // element for the field checks.
            var cliente = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal("Fazenda Boa Vista", (string)cliente["Descricao"]);
            Assert.Equal("11122233344", (string)cliente["CPF_CNPJ"]);
            Assert.Equal(1, (int)cliente["CodFuncionario"]);
        }

        [Fact]
        public void Mobile_CustomersV3_SendTheSellersActiveOnesWithTheirEmailsByKind()
        {
            var r = Enviar(HttpMethod.Get, "api/v3/ClientesMobile?dataUltimaSincronizacao=", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var cliente = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal("Fazenda Boa Vista", (string)cliente["Descricao"]);
            Assert.Equal("contato@boavista.test", (string)cliente["Email"]);
            // The two addresses of the NF-e kind arrive joined by a semicolon in one field, kept
            // apart from the contact address.
            Assert.Equal("nfe@boavista.test;fiscal@boavista.test", (string)cliente["EmailNfe"]);
        }

        [Fact]
        public void Mobile_Titles_FirstSyncSendsTheOpenReceivables()
        {
            var r = Enviar(HttpMethod.Get, "api/v3/FinanceiroTitulosMobile?dataUltimaSincronizacao=", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // The settled title has no balance; the payable is blocked for the user
            var titulo = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal("1001", (string)titulo["Numero"]);
            Assert.Equal(60m, (decimal)titulo["Saldo"]);
        }

        [Fact]
        public void Mobile_MenuAccess_OnlyTheEntriesTheUserHolds()
        {
            // The same token is sent with two menu codes. The body is a bare JSON boolean, not an
            // object, so both answers are parsed as a JToken.
            var permitido = Enviar(HttpMethod.Get, "api/VerificaPermissoesMenuMobile?codigoMenu=370", BancoERP.TokenMobile);
            var negado = Enviar(HttpMethod.Get, "api/VerificaPermissoesMenuMobile?codigoMenu=371", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.OK, permitido.StatusCode);
            Assert.True(JToken.Parse(Corpo(permitido)).Value<bool>());
            Assert.False(JToken.Parse(Corpo(negado)).Value<bool>());
        }

        [Fact]
        public void Mobile_Orders_OfTheWindowWithTheirItems()
        {
            // This request leaves out diasPermanencia and is expected to succeed, while the next
            // test shows that an explicit 0 is refused.
            var r = Enviar(HttpMethod.Get, "api/v3/PedidosMobile?diaInicio=3&diaFim=0", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var pedido = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal(501, (int)pedido["Numero"]);
            var item = Assert.Single((JArray)pedido["Itens"]);
            Assert.Equal(18m, (decimal)item["ValorTotal"]);
        }

        [Fact]
        public void Mobile_Orders_WithoutDaysOfPermanence_IsRefused()
        {
            // The refusal message quotes the value received, here 0.
            var r = Enviar(HttpMethod.Get, "api/v3/PedidosMobile?diasPermanencia=0", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("Dias de permanência dos dados não informado ou inválido (0)", Corpo(r));
        }

        [Fact]
        public void Calterio_DavPrint_ConfirmedOnlyOnce()
        {
            // The DAV kind goes into the query string as the enum's integer value, not its name.
            string url = "api/Calterio/DAVs/Impressao?codEmpresa=" + BancoERP.CodEmpresa + "&codigoDAV=" + BancoERP.CodDavOS
                + "&tipoDAV=" + (int)TipoDAV.OrdemServico + "&codECF=2&contadorOrdemOperacaoECFImpressao=7";

            var primeira = Enviar(HttpMethod.Post, url, BancoERP.TokenCorteva);
            // The second post is identical to the first. It fails only because the first one
            // recorded the confirmation, so this test changes shared database state.
            var segunda = Enviar(HttpMethod.Post, url, BancoERP.TokenCorteva);

            Assert.Equal(HttpStatusCode.OK, primeira.StatusCode);
            Assert.Equal(HttpStatusCode.BadRequest, segunda.StatusCode);
            Assert.Contains("O DAV-OS já teve sua impressão confirmada.", Corpo(segunda));
        }

        [Fact]
        public void Calterio_FiscalPrinter_SavedAndItsSerialNotRepeated()
        {
            // Both posts send this same object, so the second can differ from the first only in
            // arriving after the serial is stored.
            var ecf = new JObject { ["Descricao"] = "ECF do caixa 1", ["CodEmpresas"] = BancoERP.CodEmpresa, ["NumeroSerie"] = "BE091210100011204512", ["CodECFVersoes"] = 1, ["NumeroECF"] = 1 };

            var gravado = Enviar(HttpMethod.Post, "api/Calterio/ECFs", BancoERP.TokenCorteva, ecf);
            var repetido = Enviar(HttpMethod.Post, "api/Calterio/ECFs", BancoERP.TokenCorteva, ecf);

            Assert.Equal(HttpStatusCode.OK, gravado.StatusCode);
            // A positive Cod shows the first post stored the printer and returned its generated
            // key.
            Assert.True((int)JObject.Parse(Corpo(gravado))["Cod"] > 0);
            Assert.Equal(HttpStatusCode.BadRequest, repetido.StatusCode);
            Assert.Contains("Número de Série 'BE091210100011204512' já cadastrado.", Corpo(repetido));
        }

        [Fact]
        public void Cities_AllWithTheirIbgeCode()
        {
            var r = Enviar(HttpMethod.Get, "api/Cidades", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var cidade = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal("Passo Fundo", (string)cidade["Descricao"]);
            Assert.Equal("RS", (string)cidade["UF"]);
            Assert.Equal(4314100, (int)cidade["CodCidadeIBGE"]);
        }

        [Fact]
        public void Cities_WithoutToken_IsRefused()
        {
            // Calls the client directly instead of Enviar so that the request carries no
            // Authorization header at all.
            var r = client.GetAsync("api/Cidades").Result;

            // The check runs inside the action's try, whose catch answers every exception as a
            // server error
            Assert.Equal(HttpStatusCode.InternalServerError, r.StatusCode);
        }

        [Fact]
        public void WhatsappTemplate_TokenOfAnotherApi_IsRefused()
        {
            var corpo = new JObject { ["CodTemplatesMensagens"] = 1, ["CodConfiguradorProvedores"] = 1, ["TelefoneDestinatario"] = "5554999990000", ["Componentes"] = new JObject() };

            // Sends the mobile token to the messaging action, so the body is valid and only the
            // token's API is wrong.
            var r = Enviar(HttpMethod.Post, "api/mensagens/whatsapp/mensagem", BancoERP.TokenMobile, corpo);

            // The check runs inside the action's try, whose last catch answers every exception,
            // the check's refusal included, as a bad request
            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
        }

        [Fact]
        public void PortalCliente_StoreCategories_TheStoresOwn()
        {
            var r = Enviar(HttpMethod.Get, "api/CategoriasEcommercePortalCliente?codEcommerce=" + BancoERP.CodECommerce, BancoERP.TokenPortalCliente);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var categoria = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal("Sementes", (string)categoria["Descricao"]);
        }

        [Fact]
        public void PortalCliente_CategoriesOfAnUnknownStore_AreRefused()
        {
            // Code 999 is expected to match no store, and the action names that in its message.
            var r = Enviar(HttpMethod.Get, "api/CategoriasEcommercePortalCliente?codEcommerce=999", BancoERP.TokenPortalCliente);

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("E-commerce não encontrado!", Corpo(r));
        }

        /// <summary>
        /// Posts the routine code as the whole body: a code of 5 is sent as the text 5, which is
        /// valid JSON for a numeric parameter.
        /// </summary>
        HttpResponseMessage ExecutarRotinaSQL(string token)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Post, "api/RotinasAutomaticas/RotinasSQL")
            {
                Content = new StringContent(BancoERP.CodRotinaSQL.ToString(), System.Text.Encoding.UTF8, "application/json")
            };
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
            return client.SendAsync(pedido).Result;
        }

        [Fact]
        public void AutomaticRoutine_SqlRoutine_RunsItsCommand()
        {
            var r = ExecutarRotinaSQL(BancoERP.TokenRotinas);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // Opens a separate connection to the ERP database to see the routine's side effect
            // directly, not through the API.
            using (var c = new System.Data.SqlClient.SqlConnection(BancoERP.ConexaoERP))
            {
                c.Open();
                var linhas = new System.Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM TAB_TelefonesTipos WHERE Descricao = 'Celular da rotina'", c).ExecuteScalar();
                // Exactly one matching row means the command ran and inserted once.
                Assert.Equal(1, System.Convert.ToInt32(linhas));
            }
        }

        [Fact]
        public void AutomaticRoutine_TokenOfAnotherApi_IsRefused()
        {
            // The check runs inside the action's try, whose catches answer as a server error
            Assert.Equal(HttpStatusCode.InternalServerError, ExecutarRotinaSQL(BancoERP.TokenMobile).StatusCode);
        }

        [Fact]
        public void Implanta_Distributor_TheCompanyAsTheMakerReadsIt()
        {
            var r = Enviar(HttpMethod.Get, "api/ihara/sendDistributor/" + BancoERP.CodEmpresa, BancoERP.TokenIhara);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // The action answers the JSON text of the rows
            var revenda = Assert.Single(JArray.Parse(JToken.Parse(Corpo(r)).ToString()));
            // The reseller fields come back as strings, even the numeric company code and city
            // code.
            Assert.Equal(BancoERP.CodEmpresa.ToString(), (string)revenda["codi_rev"]);
            Assert.Equal("12345678000195", (string)revenda["cnpj_rev"]);
            Assert.Equal("4314100", (string)revenda["muni_rev"]);
        }

        [Fact]
        public void Implanta_WithoutResellerCode_IsRefused()
        {
            // Leaves the reseller segment out of the route, and the action answers with a bad
            // request naming the missing code.
            var r = Enviar(HttpMethod.Get, "api/ihara/sendDistributor", BancoERP.TokenIhara);

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("O código da revenda não foi informado.", Corpo(r));
        }
    }
}
