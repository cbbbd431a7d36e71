/*
 * Tests how the AzureDevops client reads epics. A WIQL query posted at organisation level returns
 * work item ids, and each id is then fetched from the project's workitems route to read its title.
 * The stub answers the query with ids 7 and 9 and builds every other reply from the id in the
 * path, so the recorded order is the query, then 7, then 9. A 401 reply must raise a plain
 * Exception carrying the service's message field.
 */
using System;
using System.Linq;
using Jalritor.Integracoes.AzureDevops.Entidades;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class AzureDevopsTests
    {
        private static ConfiguracoesAzureDevops Configuracoes(string url)
        {
            return new ConfiguracoesAzureDevops { UrlBase = url, TokenAcesso = "pat123", Organizacao = "org", Projeto = "proj" };
        }

        [Fact]
        public void RetornaEpics_QueriesTheEpicsAndReadsEachTitle()
        {
            // For /org/proj/_apis/wit/workitems/9?api-version=6.0, splitting on '/' gives
            // 9?api-version=6.0 at index 6, and the second split drops the query string, leaving 9
            // for both the id and the title.
            using (var servidor = new ServidorLocal((metodo, caminho) =>
                caminho.StartsWith("/org/_apis/wit/wiql")
                    ? Tuple.Create(200, "{\"workItems\":[{\"id\":7},{\"id\":9}]}")
                    : Tuple.Create(200, "{\"id\":" + caminho.Split('/')[6].Split('?')[0] + ",\"fields\":{\"System.Title\":\"Epic " + caminho.Split('/')[6].Split('?')[0] + "\"}}")))
            {
                var epics = new AzureDevops.AzureDevops(Configuracoes(servidor.Url)).RetornaEpics();

                Assert.Equal(new[] { 7, 9 }, epics.Select(e => e.Codigo));
                Assert.Equal(new[] { "Epic 7", "Epic 9" }, epics.Select(e => e.Descricao));
                var consulta = servidor.Requisicoes[0];
                Assert.Equal("POST", consulta.Metodo);
                Assert.Contains("[System.WorkItemType] = 'Epic'", consulta.Corpo);
                // This is Basic authentication with an empty user name and the access token as the
                // password.
                Assert.Equal("Basic " + Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(":pat123")), consulta.Cabecalhos["Authorization"]);
                Assert.Equal("/org/proj/_apis/wit/workitems/9?api-version=6.0", servidor.Requisicoes[2].Caminho);
            }
        }

        [Fact]
        public void RetornaEpics_ErrorStatus_ThrowsTheServiceMessage()
        {
            using (var servidor = new ServidorLocal(401, "{\"message\":\"TF401019: sem acesso ao projeto\"}"))
            {
                var ex = Assert.Throws<Exception>(() => new AzureDevops.AzureDevops(Configuracoes(servidor.Url)).RetornaEpics());

                Assert.Equal("TF401019: sem acesso ao projeto", ex.Message);
            }
        }
    }
}
