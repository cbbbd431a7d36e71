/*
 * Exercises the API's access checks and a number of its actions over HTTP against the host that
 * the collection shares. The checks cover portal tokens, token issuing, the Calterio actions with
 * the Corteva token, the mobile actions, and mobile login. Get sends a bearer token only when one
 * is given, so the same helper covers both the refused and the granted requests. Refusals are told
 * apart by status code and by the message text in the body.
 */
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using Jalritor.ERP.Dominio.ApiControllers;
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP, on the ERP's database: the actions with good input and
    /// with a request the code rejects (no token, a token of another kind of API).
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class ApiTests
    {
        readonly HttpClient client;

        public ApiTests(ServidorApi servidor) { client = servidor.Host.Client; }

        /// <summary>
        /// Without a token, the Authorization header is left off entirely. The missing-token tests
        /// rely on this.
        /// </summary>
        HttpResponseMessage Get(string url, string token = null)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Get, url);
            if (token != null)
                pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
            return client.SendAsync(pedido).Result;
        }

        static string Corpo(HttpResponseMessage r) => r.Content.ReadAsStringAsync().Result;

        [Fact]
        public void PortalCliente_ServicesOffered_WithItsToken()
        {
            var r = Get("api/APIsDisponiveisPortalCliente", BancoERP.TokenPortalCliente);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var codigos = JArray.Parse(Corpo(r)).Select(c => (int)c).ToList();
            // Twelve service codes, with Inicio first. SaldoGraos must be among them.
            Assert.Equal(12, codigos.Count);
            Assert.Equal((int)ServicosDisponiveis.Inicio, codigos.First());
            Assert.Contains((int)ServicosDisponiveis.SaldoGraos, codigos);
        }

        [Fact]
        public void PortalCliente_WithoutToken_IsUnauthorized()
        {
            var r = Get("api/APIsDisponiveisPortalCliente");

            Assert.Equal(HttpStatusCode.Unauthorized, r.StatusCode);
            // The refusal reason is read from the Message field of the JSON error body.
            Assert.Equal("Token de acesso não informado.", (string)JObject.Parse(Corpo(r))["Message"]);
        }

        [Fact]
        public void PortalCliente_TokenOfTheMobileApi_IsUnauthorized()
        {
            // A valid token issued for the mobile API is still refused by the portal.
            var r = Get("api/APIsDisponiveisPortalCliente", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.Unauthorized, r.StatusCode);
            Assert.Equal("Token de acesso sem permissão para esta API.", (string)JObject.Parse(Corpo(r))["Message"]);
        }

        [Fact]
        public void PortalCliente_UnknownToken_IsUnauthorized()
        {
            var r = Get("api/APIsDisponiveisPortalCliente", "token-que-nao-existe");

            Assert.Equal(HttpStatusCode.Unauthorized, r.StatusCode);
            Assert.Equal("Token de acesso inválido.", (string)JObject.Parse(Corpo(r))["Message"]);
        }
        [Fact]
        public void Token_KindThatIssuesNoToken_IsRefused()
        {
            // A GET with the login and password in the query. The Mobile kind gets 400, even with
            // the right credentials, because that kind is not enabled for issuing tokens.
            var r = Get("api/token/" + (int)TipoAPI.Mobile + "?login=" + BancoERP.LoginApi + "&senha=" + BancoERP.SenhaApi);

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("não se encontra entre as APIs habilitadas para geração de token", Corpo(r));
        }

        [Fact]
        public void Token_WrongPassword_IsRefused()
        {
            // The kind is accepted here, so the refusal comes from the password alone.
            var r = Get("api/token/" + (int)TipoAPI.Integracao_Corteva + "?login=" + BancoERP.LoginApi + "&senha=outra");

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("Login ou senha inválidos.", Corpo(r));
        }

        [Fact]
        public void Calterio_Sellers_ActiveOnesWithTheirDocumentDigits()
        {
            // The Calterio actions accept the Corteva integration token.
            var r = Get("api/Calterio/Vendedores", BancoERP.TokenCorteva);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // Only one seller is expected, so any other seeded seller must be inactive or
            // excluded.
            var vendedor = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal(1, (int)vendedor["Codigo"]);
            Assert.Equal("Ana Vendedora", (string)vendedor["Nome"]);
            Assert.Equal("12345678909", (string)vendedor["CPF_CNPJ"]);
            // A city code of 0 is sent as null, which the API's JSON leaves out
            Assert.Null(vendedor["Municipio_Codigo"]);
        }

        [Fact]
        public void Calterio_Customers_ActiveOnesWithTheFirstInvoiceEmail()
        {
            var r = Get("api/Calterio/Clientes", BancoERP.TokenCorteva);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var clientes = JArray.Parse(Corpo(r));
            // Inactive customers are left out of the list.
            Assert.DoesNotContain(clientes, c => (string)c["Nome"] == "Sitio Inativo");
            Assert.Equal("nfe@boavista.test", (string)clientes.Single(c => (string)c["Nome"] == "Fazenda Boa Vista")["Email"]);
        }

        [Fact]
        public void Calterio_WithoutToken_IsUnauthorized()
        {
            Assert.Equal(HttpStatusCode.Unauthorized, Get("api/Calterio/Vendedores").StatusCode);
        }
        [Fact]
        public void Mobile_Crops_WithoutKindReadAsZero()
        {
            var r = Get("api/CulturasMobile", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var cultura = Assert.Single(JArray.Parse(Corpo(r)));
            Assert.Equal("Soja", (string)cultura["Descricao"]);
            // A crop with no kind is answered with 0 instead of null.
            Assert.Equal(0, (int)cultura["CodCulturaTipo"]);
        }

        [Fact]
        public void Mobile_UserPriceTypes_OfTheTokensUser()
        {
            var r = Get("api/UsuarioProdutoPrecoTipoMobile", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var tipo = Assert.Single(JArray.Parse(Corpo(r)));
            // The price types of the user that the mobile token belongs to.
            Assert.Equal(3, (int)tipo["CodProdutosPrecosTipo"]);
        }

        [Fact]
        public void Mobile_TokenOfAnIntegration_IsRefused()
        {
            var r = Get("api/CulturasMobile", BancoERP.TokenCorteva);

            // The check runs inside the action's try, whose last catch answers every exception,
            // the check's refusal included, as a server error
            Assert.Equal(HttpStatusCode.InternalServerError, r.StatusCode);
            // The body's ExceptionType shows that the 500 wraps the refusal, not some other fault.
            Assert.Equal(typeof(System.Web.Http.HttpResponseException).FullName, (string)JObject.Parse(Corpo(r))["ExceptionType"]);
        }
        /// <summary>
        /// Posts the user and password as JSON, with a fixed bearer value in place of a token.
        /// </summary>
        HttpResponseMessage Entrar(string senha)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Post, "api/LoginMobile")
            {
                Content = new StringContent(new JObject { ["Usuario"] = BancoERP.LoginApi, ["Senha"] = senha }.ToString(), System.Text.Encoding.UTF8, "application/json")
            };
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", "chave-do-dispositivo");
            return client.SendAsync(pedido).Result;
        }

        [Fact]
        public void MobileLogin_WithoutThePlansMobileModule_IsRefused()
        {
            // The right password still gets 400, with the message that the customer lacks
            // permission for the mobile app.
            var r = Entrar(BancoERP.SenhaApi);

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("Cliente sem permissão para utilizar o aplicativo Mobile!", Corpo(r));
        }

        [Fact]
        public void MobileLogin_WrongPassword_IsRefused()
        {
            // A wrong password gives the generic login message.
            var r = Entrar("errada");

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("Login ou senha inválidos.", Corpo(r));
        }
    

        /// <summary>
        /// The same token route as at 228, but a POST with the credentials in a JSON body.
        /// </summary>
        HttpResponseMessage PedirToken(string senha)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Post, "api/token/" + (int)TipoAPI.Integracao_Corteva)
            {
                Content = new StringContent(new JObject { ["login"] = BancoERP.LoginApi, ["senha"] = senha }.ToString(), System.Text.Encoding.UTF8, "application/json")
            };
            return client.SendAsync(pedido).Result;
        }

        [Fact]
        public void Token_StoredUsersLoginAndPassword_AnswersItsToken_AWrongPasswordIsRefused()
        {
            var r = PedirToken(BancoERP.SenhaApi);
            var errada = PedirToken("errada");

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // The body is a bare JSON string that equals the stored Corteva token.
            Assert.Equal(BancoERP.TokenCorteva, JToken.Parse(Corpo(r)).Value<string>());
            // The wrong password gets 400 on the POST form too.
            Assert.Equal(HttpStatusCode.BadRequest, errada.StatusCode);
            Assert.Contains("Login ou senha inválidos.", Corpo(errada));
        }
}
}
