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
        readonly HttpClient client;

        public ApiGruposTests(ServidorApi servidor) { client = servidor.Host.Client; }

        HttpResponseMessage Enviar(HttpMethod metodo, string url, string token)
        {
            var pedido = new HttpRequestMessage(metodo, url);
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
            return client.SendAsync(pedido).Result;
        }

        static string Corpo(HttpResponseMessage r) => r.Content.ReadAsStringAsync().Result;

        [Fact]
        public void Mobile_StockTypes_TheSettingsFilledSlots()
        {
            var r = Enviar(HttpMethod.Get, "api/TipoEstoqueMobile", BancoERP.TokenMobile);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            var tipos = JArray.Parse(Corpo(r));
            // Slot 2 is empty: the codes keep the slot numbers
            Assert.Equal(new[] { 1, 3 }, tipos.Select(t => (int)t["Cod"]));
            Assert.Equal("Em poder de terceiros", (string)tipos[1]["Descricao"]);
            Assert.False((bool)tipos[0]["ControlarCliente"]);
            Assert.True((bool)tipos[1]["ControlarCliente"]);
            Assert.True((bool)tipos[1]["ControlarGradeLote"]);
        }

        [Fact]
        public void Calterio_DavPrint_ConfirmedOnlyOnce()
        {
            string url = "api/Calterio/DAVs/Impressao?codEmpresa=" + BancoERP.CodEmpresa + "&codigoDAV=" + BancoERP.CodDavOS
                + "&tipoDAV=" + (int)TipoDAV.OrdemServico + "&codECF=2&contadorOrdemOperacaoECFImpressao=7";

            var primeira = Enviar(HttpMethod.Post, url, BancoERP.TokenCorteva);
            var segunda = Enviar(HttpMethod.Post, url, BancoERP.TokenCorteva);

            Assert.Equal(HttpStatusCode.OK, primeira.StatusCode);
            Assert.Equal(HttpStatusCode.BadRequest, segunda.StatusCode);
            Assert.Contains("O DAV-OS já teve sua impressão confirmada.", Corpo(segunda));
        }

        [Fact]
        public void Implanta_Distributor_TheCompanyAsTheMakerReadsIt()
        {
            var r = Enviar(HttpMethod.Get, "api/ihara/sendDistributor/" + BancoERP.CodEmpresa, BancoERP.TokenIhara);

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // The action answers the JSON text of the rows
            var revenda = Assert.Single(JArray.Parse(JToken.Parse(Corpo(r)).ToString()));
            Assert.Equal(BancoERP.CodEmpresa.ToString(), (string)revenda["codi_rev"]);
            Assert.Equal("12345678000195", (string)revenda["cnpj_rev"]);
            Assert.Equal("4314100", (string)revenda["muni_rev"]);
        }

        [Fact]
        public void Implanta_WithoutResellerCode_IsRefused()
        {
            var r = Enviar(HttpMethod.Get, "api/ihara/sendDistributor", BancoERP.TokenIhara);

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("O código da revenda não foi informado.", Corpo(r));
        }
    }
}
