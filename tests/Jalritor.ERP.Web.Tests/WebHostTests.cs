using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP: Global.asax registers Web API's routes and the host finds
    /// the ApiController classes of Jalritor.ERP.Dominio; its start made the database; the Hangfire
    /// dashboard serves its pages and commands at every depth below /hangfire.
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

        [Fact]
        public void StartMadeTheDatabaseWithEveryColumnOfTheModelsTables()
        {
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                var colunas = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                using (var c = new SqlConnection(BancoERP.ConexaoERP))
                {
                    c.Open();
                    using (var r = new SqlCommand("SELECT TABLE_NAME, COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS", c).ExecuteReader())
                        while (r.Read()) colunas.Add(r.GetString(0) + "." + r.GetString(1));
                }
                // The ERP's own tables (the stand-in keeps one table of a name in all schemas); V_Notas and V_NotasPrazoMedio are made as views
                var faltam = Regex.Matches(script, @"create table \[dbo\]\.\[(\w+)\] \(([\s\S]*?)\n\);").Cast<Match>()
                    .Where(t => t.Groups[1].Value != "V_Notas" && t.Groups[1].Value != "V_NotasPrazoMedio")
                    .SelectMany(t => Regex.Matches(t.Groups[2].Value, @"^\s+\[(\w+)\]", RegexOptions.Multiline).Cast<Match>().Select(c => t.Groups[1].Value + "." + c.Groups[1].Value))
                    .Where(c => !colunas.Contains(c)).ToList();
                Assert.Empty(faltam);
            }
        }

        [Fact]
        public void StartMakesTheHangfireUserTheJobServerLogsInAs()
        {
            // the automatic routines' saves check this user before they schedule their jobs
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                Assert.True(new Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.UsuarioHangfire(db).VerificaUsuarioExiste());
        }

        string Pagina(string url)
        {
            using (var r = host.Client.GetAsync(url).Result)
            {
                Assert.Equal(HttpStatusCode.OK, r.StatusCode);
                return r.Content.ReadAsStringAsync().Result;
            }
        }

        [Fact]
        public void Dashboard_TriggeredRecurringJob_RunsAndShowsOnItsSucceededAndDetailsPages()
        {
            // A failing SQL routine with its e-mail warning on schedules the warning's e-mail as a recurring job
            int cod;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                var rotina = db.TAB_RotinasAutomaticasRotinasSQL.Add(new TAB_RotinasAutomaticasRotinasSQL { Descricao = "Rotina que falha", ExpressaoCrontab = "0 1 * * *", SQLExecutar = "SELECT * FROM TabelaInexistente", EnviarEmailFalha = true, EmailFalha = "ti@agroloja.test" });
                db.SaveChanges();
                cod = rotina.Cod;
            }
            var pedido = new HttpRequestMessage(HttpMethod.Post, "api/RotinasAutomaticas/RotinasSQL") { Content = new StringContent(cod.ToString(), Encoding.UTF8, "application/json") };
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", BancoERP.TokenRotinas);
            host.Client.SendAsync(pedido).Result.Dispose();
            string job;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                job = "envioEmail_" + db.TAB_RotinasAutomaticasEnvioEmail.Max(e => e.Cod);
            Assert.Contains(job, Pagina("hangfire/recurring"));
            // a job the storage no longer holds has its page too
            Pagina("hangfire/jobs/details/999999");

            // The recurring jobs page's "trigger now" button posts the selected ids
            var disparo = host.Client.PostAsync("hangfire/recurring/trigger", new FormUrlEncodedContent(new[] { new KeyValuePair<string, string>("jobs[]", job) })).Result;

            Assert.Equal(HttpStatusCode.NoContent, disparo.StatusCode);
            Match detalhes = Match.Empty;
            for (var ate = DateTime.UtcNow.AddSeconds(60); !detalhes.Success && DateTime.UtcNow < ate; Thread.Sleep(500))
                detalhes = Regex.Match(Pagina("hangfire/jobs/succeeded"), @"hangfire/jobs/details/\d+");
            Assert.True(detalhes.Success);
            Assert.Contains("MonitorarRotinasAutomaticasEnvioEmail", Pagina(detalhes.Value));
        }
    }
}
