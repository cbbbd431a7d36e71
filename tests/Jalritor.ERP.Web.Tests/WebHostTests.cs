using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.Repositorio;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP: Global.asax registers Web API's routes and the host finds
    /// the ApiController classes of Jalritor.ERP.Dominio; its start made the database.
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
    }
}
