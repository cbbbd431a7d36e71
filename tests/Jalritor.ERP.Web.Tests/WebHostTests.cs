using System.Net;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP: Global.asax registers Web API's routes and the host finds
    /// the ApiController classes of Jalritor.ERP.Dominio.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class WebHostTests
    {
        readonly WebHost host;

        public WebHostTests(ServidorApi servidor) { host = servidor.Host; }

        JObject Get(string url, out HttpStatusCode status)
        {
            using (var r = host.Client.GetAsync(url).Result)
            {
                status = r.StatusCode;
                return JObject.Parse(r.Content.ReadAsStringAsync().Result);
            }
        }

        [Fact]
        public void DefaultRouteFindsTheDomainController()
        {
            // The controller of 014 is found; it declares no action, so the request is refused
            var body = Get("api/RegrasAtribuicaoTabelasPrecoMobile", out var status);
            Assert.Equal(HttpStatusCode.NotFound, status);
            Assert.Equal("No action was found on the controller 'RegrasAtribuicaoTabelasPrecoMobile' that matches the request.", (string)body["MessageDetail"]);
        }

        [Fact]
        public void DefaultRouteRefusesAControllerTheDomainLacks()
        {
            var body = Get("api/ControladorInexistente/1", out var status);
            Assert.Equal(HttpStatusCode.NotFound, status);
            Assert.Equal("No type was found that matches the controller named 'ControladorInexistente'.", (string)body["MessageDetail"]);
        }
    }
}
