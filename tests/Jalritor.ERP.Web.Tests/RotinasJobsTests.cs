/*
 * Drives scheduled-job and Azure DevOps webhook endpoints of the shared host, then checks the rows
 * each call leaves. Each test seeds rows with a DataBaseEntities context or uses rows that
 * BancoERP created. It posts through Enviar with the routines or the Azure DevOps bearer token,
 * then reads the result in a fresh context. Corpo turns a failing response into the assertion
 * message. The webhook tests rely on BancoERP's fixed codes for the work item, its task, the
 * activity, the mapped user and the expected status.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP, up to where each job would reach an outside service: the
    /// financial alert and the message routines by SMS with their provider not in use, and the
    /// Azure DevOps webhooks deleting a work item's task, moving an activity to the work item's
    /// state and editing its description.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class RotinasJobsTests
    {
        readonly HttpClient client;

        public RotinasJobsTests(ServidorApi servidor) { client = servidor.Host.Client; }

        /// <summary>
        /// Blocks on SendAsync, so each request finishes before the next one starts; the two-edit
        /// test relies on this for its order.
        /// </summary>
        HttpResponseMessage Enviar(string url, string token, string corpo)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Post, url) { Content = new StringContent(corpo, System.Text.Encoding.UTF8, "application/json") };
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
            return client.SendAsync(pedido).Result;
        }

        /// <summary>
        /// Used as the message of the OK assertions, so a failure shows what the host answered.
        /// </summary>
        static string Corpo(HttpResponseMessage r) => r.Content.ReadAsStringAsync().Result;

        /// <summary>
        /// The routine is found by its code and its provider read: an SMS routine whose provider is
        /// set to not in use ends without selecting or sending.
        /// </summary>
        [Theory]
        [InlineData("AlertaFinanceiro")]
        [InlineData("EnvioMensagens")]
        public void RoutineBySmsWithItsProviderNotInUse_EndsWithoutSending(string rotina)
        {
            int cod;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // Saved first so its Cod exists when the routines below point at it.
                var provedor = db.TAB_ConfiguradorProvedores.Add(new TAB_ConfiguradorProvedores { Descricao = "SMS desligado", TipoAmbiente = TipoAmbienteProvedor.NaoUtiliza });
                db.SaveChanges();
                // Both routines are built, but only the one for the theory's case is added; the
                // other is never saved.
                var alerta = new TAB_RotinasAutomaticasAlertaFinanceiro { Descricao = "Alerta por SMS", FormaEnvio = FormaEnvioAlertaFinanceiro.SMS, CodConfiguradorProvedores = provedor.Cod, TextoEnvio = "x", HorarioEnvio = "08:00", NaoEnviarAvisoFalha = true };
                var mensagens = new TAB_RotinasAutomaticasEnvioMensagens { Descricao = "Aniversário por SMS", TipoRotina = TipoRotinaEnvioMensagens.MensagemAniversariantes, DiaEnvio = DiaEnvio.NoDia, FormaEnvio = FormaEnvioMensagens.SMS, CodConfiguradorProvedores = provedor.Cod, TextoEnvio = "x", ExpressaoCrontab = "0 8 * * *", NaoEnviarAvisoFalha = true };
                if (rotina == "AlertaFinanceiro")
                    db.TAB_RotinasAutomaticasAlertaFinanceiro.Add(alerta);
                else
                    db.TAB_RotinasAutomaticasEnvioMensagens.Add(mensagens);
                db.SaveChanges();
                // Picks the Cod of whichever routine was saved.
                cod = rotina == "AlertaFinanceiro" ? alerta.Cod : mensagens.Cod;
            }
            // The financial-alert endpoint takes a JSON object with the routine code and an empty
            // company-configuration list; the message endpoint takes the bare code.
            string corpo = rotina == "AlertaFinanceiro" ? new JObject { ["CodRotinasAutomaticasAlertaFinanceiro"] = cod, ["CodEmpresasConfiguracoes"] = new JArray() }.ToString() : cod.ToString();

            var r = Enviar("api/RotinasAutomaticas/" + rotina, BancoERP.TokenRotinas, corpo);
            // The same request with an unknown token must not get OK, showing the endpoint checks
            // the bearer token.
            var semToken = Enviar("api/RotinasAutomaticas/" + rotina, "token-desconhecido", corpo);

            Assert.True(r.StatusCode == HttpStatusCode.OK, Corpo(r));
            Assert.NotEqual(HttpStatusCode.OK, semToken.StatusCode);
            // No e-mail-send row may carry the routine's code as its control code.
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                Assert.False(db.TAB_RotinasAutomaticasEnvioEmail.Any(e => e.CodigoControle == cod));
        }

        [Fact]
        public void AzureDevopsTarefas_DeletedWorkItem_DeletesItsTaskWithItsTimesAndClearsTheActivitysSprint()
        {
            // Only resource.id of the webhook payload is sent; it names the work item that
            // BancoERP linked to a task.
            var r = Enviar("api/AzureDevops/Tarefas/Deletar", BancoERP.TokenAzureDevops, "{\"resource\":{\"id\":" + BancoERP.IdWorkItemTarefa + "}}");

            Assert.True(r.StatusCode == HttpStatusCode.OK, Corpo(r));
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // The task, its time entries and its Azure DevOps link must all be gone, and the
                // activity must be left with no sprint.
                Assert.False(db.TAB_Tarefas.Any(t => t.Cod == BancoERP.CodTarefaAzure));
                Assert.False(db.TAB_TarefasTempos.Any(t => t.CodTarefas == BancoERP.CodTarefaAzure));
                Assert.False(db.TAB_TarefasAzureDevops.Any(t => t.IdAzureDevops == BancoERP.IdWorkItemTarefa));
                Assert.Null(db.crm_TAB_Atividades.Single(a => a.Cod == BancoERP.CodAtividadeAzure).CodConfiguracoesSprint);
            }
        }

        [Fact]
        public void AzureDevopsAtividades_ActiveWorkItem_MovesTheActivityToItsStatusAndTheChanger()
        {
            int cod;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // A fresh activity, so the test does not depend on the state of BancoERP's own
                // activity.
                var atividade = db.crm_TAB_Atividades.Add(new Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_Atividades { CodAtividadesGrupos = 1, Status = 10, CodUsuariosResponsavel = 2 });
                db.SaveChanges();
                cod = atividade.Cod;
            }
            // Mirrors the fields of an Azure DevOps revision: the custom field carries the
            // activity's Cod, System.State carries the new state and System.ChangedBy carries the
            // user whose uniqueName the host maps to a contact.
            var corpo = new JObject { ["resource"] = new JObject { ["revision"] = new JObject { ["fields"] = new JObject
            {
                ["CustomField.CRMActivityCode"] = cod,
                ["System.State"] = "Active",
                ["System.ChangedBy"] = new JObject { ["uniqueName"] = BancoERP.UsuarioAzureDevops }
            } } } };

            var r = Enviar("api/AzureDevops/Atividades/AlterarStatus", BancoERP.TokenAzureDevops, corpo.ToString());

            Assert.True(r.StatusCode == HttpStatusCode.OK, Corpo(r));
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                var atividade = db.crm_TAB_Atividades.Single(a => a.Cod == cod);
                // The state Active must map to BancoERP.StatusAtivo, and the changer must map to
                // BancoERP.CodContatoDesenvolvedor.
                Assert.Equal(BancoERP.StatusAtivo, atividade.Status);
                Assert.Equal(BancoERP.CodContatoDesenvolvedor, atividade.CodUsuariosResponsavel);
            }
        }

        [Fact]
        public void AzureDevopsAtividades_TwoDescriptionEdits_LeaveTwoDatedHistoryEntriesTheLastWithTheSecondText()
        {
            int cod;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                var atividade = db.crm_TAB_Atividades.Add(new crm_TAB_Atividades { CodAtividadesGrupos = 1, Status = 10, CodUsuariosResponsavel = 2, Titulo = "Relatório", Descricao = "texto inicial" });
                db.SaveChanges();
                cod = atividade.Cod;
                // The seeded history entry is dated yesterday, so it falls before antes and the
                // query below leaves it out.
                db.crm_TAB_AtividadesHistorico.Add(new crm_TAB_AtividadesHistorico { CodAtividades = cod, Titulo = "Relatório", Descricao = "texto inicial", Data = DateTime.Today.AddDays(-1), CodUsuarios = 2 });
                db.SaveChanges();
            }
            // Local payload builder carrying the activity's Cod, the changer and the new
            // description, with no state field.
            JObject Edicao(string texto) => new JObject { ["resource"] = new JObject { ["revision"] = new JObject { ["fields"] = new JObject
            {
                ["CustomField.CRMActivityCode"] = cod,
                ["System.ChangedBy"] = new JObject { ["uniqueName"] = BancoERP.UsuarioAzureDevops },
                ["System.Description"] = texto
            } } } };
            // Set one second before now, so entries stamped in the same second as the calls still
            // pass the >= filter.
            var antes = DateTime.Now.AddSeconds(-1);

            var primeira = Enviar("api/AzureDevops/Atividades/AlterarDescricao", BancoERP.TokenAzureDevops, Edicao("primeira versão").ToString());
            var segunda = Enviar("api/AzureDevops/Atividades/AlterarDescricao", BancoERP.TokenAzureDevops, Edicao("segunda versão").ToString());

            Assert.True(primeira.StatusCode == HttpStatusCode.OK, Corpo(primeira));
            Assert.True(segunda.StatusCode == HttpStatusCode.OK, Corpo(segunda));
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // Only the entries made by the two calls, in date order.
                var novas = db.crm_TAB_AtividadesHistorico.Where(h => h.CodAtividades == cod && h.Data >= antes).OrderBy(h => h.Data).ToList();
                Assert.Equal(new[] { "primeira versão", "segunda versão" }, novas.Select(h => h.Descricao));
                // Each new entry must be credited to the contact mapped from the changer.
                Assert.All(novas, h => Assert.Equal(BancoERP.CodContatoDesenvolvedor, h.CodUsuarios));
                // The activity itself must end with the second text.
                Assert.Equal("segunda versão", db.crm_TAB_Atividades.Single(a => a.Cod == cod).Descricao);
            }
        }
    }
}
