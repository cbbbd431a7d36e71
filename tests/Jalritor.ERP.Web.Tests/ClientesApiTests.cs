using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// The customers controller through the started host over HTTP: a customer created from the
    /// mobile app with its phone, and the same CPF sent again, which the code refuses.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class ClientesApiTests
    {
        readonly HttpClient client;

        public ClientesApiTests(ServidorApi servidor) { client = servidor.Host.Client; }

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
            Assert.True((int)cliente["Cod"] > 0);
            Assert.Equal("31415926590", (string)cliente["CpfCnpj"]);
            Assert.Equal("54999990000", (string)Assert.Single((JArray)cliente["Telefones"])["Telefone"]);

            var repetido = Postar(corpo);

            Assert.Equal(HttpStatusCode.BadRequest, repetido.StatusCode);
            Assert.Contains("Cliente já cadastrado", repetido.Content.ReadAsStringAsync().Result);
        }
    }
}
