/*
 * Exercises the customers endpoints of the host shared through the ServidorApi collection. Bodies
 * are built as JObject and answers are read back as JObject or JArray. The mobile tests
 * authenticate with BancoERP.TokenMobile. The v2 test first inserts its own APICadastros token and
 * customer 301 straight through DataBaseEntities, and only then calls the API. Every request
 * blocks on .Result, so the calls in a test run in the written order and each one sees what the
 * one before it wrote.
 */
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using Jalritor.ERP.Dominio.ApiControllers;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// The customers controller through the started host over HTTP: a customer created from the
    /// mobile app with its phone, and the same CPF sent again, which the code refuses; a customer
    /// found and updated through the v2 registration API.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class ClientesApiTests
    {
        /// <summary>
        /// BancoERP.Criar does not store this token, so the v2 test adds it as an APICadastros
        /// token of user 1 before making its calls.
        /// </summary>
        const string TokenCadastros = "c4d2b8e9-cadastros";
        readonly HttpClient client;

        public ClientesApiTests(ServidorApi servidor) { client = servidor.Host.Client; }

        /// <summary>
        /// Posts the body as UTF-8 JSON under the mobile token and waits for the answer. A new
        /// HttpRequestMessage is made on each call because HttpClient refuses to send the same
        /// message twice.
        /// </summary>
        HttpResponseMessage Postar(JObject corpo)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Post, "api/Clientes");
            pedido.Content = new StringContent(corpo.ToString(), System.Text.Encoding.UTF8, "application/json");
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", BancoERP.TokenMobile);
            return client.SendAsync(pedido).Result;
        }

        [Fact]
        public void Customers_CreatedWithItsPhone_AndTheSameCpfAgainIsRefused()
        {
            // This exact body is posted twice, so the second post carries the CpfCnpj 31415926590
            // of the customer the first post just created.
            var corpo = new JObject
            {
                ["Descricao"] = "Chacara Santa Rita",
                ["TipoPessoa"] = false,
                ["CpfCnpj"] = "31415926590",
                ["Cliente"] = true,
                ["Ativo"] = true,
                ["Endereco"] = "Estrada Velha",
                ["Bairro"] = "Interior",
                ["Telefones"] = new JArray { new JObject { ["CodTelefonesTipos"] = 7, ["Telefone"] = "54999990000" } }
            };

            var r = Postar(corpo);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var cliente = JObject.Parse(r.Content.ReadAsStringAsync().Result);
            // A Cod above zero shows the answer is the saved customer with its generated key, not
            // an echo of the body, which has no Cod.
            Assert.True((int)cliente["Cod"] > 0);
            Assert.Equal("31415926590", (string)cliente["CpfCnpj"]);
            Assert.Equal("54999990000", (string)Assert.Single((JArray)cliente["Telefones"])["Telefone"]);

            // Second post of the unchanged body; the expected answer is 400 carrying the "Cliente
            // já cadastrado" message.
            var repetido = Postar(corpo);

            Assert.Equal(HttpStatusCode.BadRequest, repetido.StatusCode);
            Assert.Contains("Cliente já cadastrado", repetido.Content.ReadAsStringAsync().Result);
        }
    

        /// <summary>
        /// Sends to the v2 routes under TokenCadastros. The body is optional, so GET requests go
        /// out with no content.
        /// </summary>
        HttpResponseMessage EnviarV2(HttpMethod metodo, string url, JObject corpo = null)
        {
            var pedido = new HttpRequestMessage(metodo, url);
            if (corpo != null)
                pedido.Content = new StringContent(corpo.ToString(), System.Text.Encoding.UTF8, "application/json");
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", TokenCadastros);
            return client.SendAsync(pedido).Result;
        }

        [Fact]
        public void CustomersV2_FoundByCpf_AndUpdatedKeepingWhatTheBodyLeavesOut()
        {
            int cod;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // The Any check keeps a rerun against the same database from adding the token a
                // second time.
                if (!db.TAB_TokenAPI.Any(t => t.Token == TokenCadastros))
                    db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = 1, TipoAPI = TipoAPI.APICadastros, Token = TokenCadastros });
                // Cod 301 is set explicitly, clear of BancoERP's 101 to 103. The customer gets a
                // street, number 12 and a neighbourhood so the PUT has fields to leave alone.
                var cliente = db.TAB_Clientes.Add(new TAB_Clientes { Cod = 301, Descricao = "Estancia Sao Jorge", CPF = "27182818205", TipoPessoa = false, Cliente = true, Ativo = true, CodVendedores = 2, Endereco = "Linha Tres", EnderecoNumero = "12", Bairro = "Interior" });
                db.SaveChanges();
                cod = cliente.Cod;
            }

            var achado = EnviarV2(HttpMethod.Get, "api/v2/Clientes?codCpfCnpj=27182818205");
            // The PUT sends only Nome and the neighbourhood of EnderecoPrincipal; street and
            // number are left out, and the checks below expect them unchanged.
            var alterado = EnviarV2(HttpMethod.Put, "api/v2/Clientes/" + cod, new JObject { ["Nome"] = "Estância São Jorge II", ["EnderecoPrincipal"] = new JObject { ["Bairro"] = "Centro" } });
            // The customer's Cod is passed in codCpfCnpj, and the test expects it to be found by
            // code as well as by CPF.
            var depois = EnviarV2(HttpMethod.Get, "api/v2/Clientes?codCpfCnpj=" + cod);
            // No customer has this CPF; the expected answer is 400 with a message, not an empty
            // page.
            var nenhum = EnviarV2(HttpMethod.Get, "api/v2/Clientes?codCpfCnpj=00000000000");

            Assert.Equal(HttpStatusCode.OK, achado.StatusCode);
            var pagina = JObject.Parse(achado.Content.ReadAsStringAsync().Result);
            Assert.Equal(1, (int)pagina["TotalRegistros"]);
            Assert.Equal("Estancia Sao Jorge", (string)pagina["Dados"][0]["Nome"]);
            Assert.Equal(HttpStatusCode.OK, alterado.StatusCode);
            var cliente2 = (JObject)JObject.Parse(depois.Content.ReadAsStringAsync().Result)["Dados"][0];
            // Accents dropped from what was sent; the number and the street the body left out stay
            Assert.Equal("Estancia Sao Jorge II", (string)cliente2["Nome"]);
            Assert.Equal("Centro", (string)cliente2["EnderecoPrincipal"]["Bairro"]);
            Assert.Equal("Linha Tres", (string)cliente2["EnderecoPrincipal"]["Endereco"]);
            Assert.Equal("12", (string)cliente2["EnderecoPrincipal"]["EnderecoNumero"]);
            Assert.Equal(HttpStatusCode.BadRequest, nenhum.StatusCode);
            Assert.Contains("Nenhum Cliente encontrado.", nenhum.Content.ReadAsStringAsync().Result);
        }

        /// <summary>
        /// A customer with no phone rows (the farm of BancoERP) gets an empty phone list from the
        /// registration API and from the mobile sync (v3 and v4), not one empty entry.
        /// </summary>
        [Fact]
        public void Customers_WithoutPhones_AnEmptyPhoneList()
        {
            int cod;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                cod = db.TAB_Clientes.Single(c => c.Descricao == "Fazenda Boa Vista").Cod;
            // The same checks run against the registration route and both mobile sync versions,
            // all under the mobile token; the sync routes get an empty dataUltimaSincronizacao.
            foreach (var url in new[] { "api/Clientes?codClientes=" + cod, "api/v3/ClientesMobile?dataUltimaSincronizacao=", "api/v4/ClientesMobile?dataUltimaSincronizacao=" })
            {
                var pedido = new HttpRequestMessage(HttpMethod.Get, url);
                pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", BancoERP.TokenMobile);
                var r = client.SendAsync(pedido).Result;
                string corpo = r.Content.ReadAsStringAsync().Result;

                // The URL and the body go into the failure message, so a failing route names
                // itself.
                Assert.True(r.StatusCode == HttpStatusCode.OK, url + ": " + corpo);
                // Single by Cod finds the farm among every customer returned, and it also fails if
                // the farm comes twice.
                var fazenda = JArray.Parse(corpo).Single(c => (int)c["Cod"] == cod);
                Assert.Empty((JArray)fazenda["Telefones"]);
            }
        }
}
}
