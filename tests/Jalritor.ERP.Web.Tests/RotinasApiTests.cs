/*
 * Posts routine codes to the automatic-routine endpoints of the host shared by the ServidorApi
 * collection, then checks what each run left in the ERP database. Each test seeds its rows through
 * a DataBaseEntities context or raw SQL and closes that context before the call, so the rows are
 * committed. It then sends one authenticated POST through Enviar and opens a fresh context to read
 * the outcome. Rows stay in the shared database after each test, so later tests see them.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP: the automatic routine that cancels pre-sales left too
    /// long in their status, on a pre-sale past the configured time and one still within it; the
    /// Fusion routine on an invoiced expedition of an order.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class RotinasApiTests
    {
        /// <summary>
        /// Client of the started host, shared with every test class in the collection; its base
        /// address makes the relative api/... paths resolve.
        /// </summary>
        readonly HttpClient client;

        public RotinasApiTests(ServidorApi servidor) { client = servidor.Host.Client; }

        /// <summary>
        /// Builds a POST with the body as UTF-8 application/json and the given bearer token, and
        /// blocks until the host answers.
        /// </summary>
        HttpResponseMessage Enviar(string url, string token, string corpo)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Post, url) { Content = new StringContent(corpo, System.Text.Encoding.UTF8, "application/json") };
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
            return client.SendAsync(pedido).Result;
        }

        [Fact]
        public void DocumentCancellation_PreSalePastItsTime_IsCancelledWithItsNote()
        {
            // The codes are copied out inside the using block so they can still be used after the
            // seeding context is disposed.
            int cod, vencida, recente;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // With a limit of 2 in TempoPermanenciaStatus, the test expects the pre-sale whose
                // status began 5 hours ago to be cancelled and the one from 30 minutes ago to be
                // kept; reason 3 is what the cancelled one must end up with.
                var rotina = new TAB_RotinasAutomaticasCancelamentoDocumentos { TipoDocumento = TipoDocumento.PreVenda, HorarioExecucao = "06:00", TempoPermanenciaStatus = 2, CodMotivoCancelamento = 3, NaoEnviarAvisoFalha = true };
                // Links the routine to the same company as the two pre-sales below.
                rotina.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Add(new TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas { CodEmpresas = BancoERP.CodEmpresa });
                db.TAB_RotinasAutomaticasCancelamentoDocumentos.Add(rotina);
                // Starts with reason 1, so finding 3 afterwards shows the routine wrote its own
                // reason.
                var a = db.TAB_PreVenda.Add(new TAB_PreVenda { CodEmpresas = BancoERP.CodEmpresa, Status = 2, Situacao = "N", DataInclusaoStatus = DateTime.Now.AddHours(-5), CodMotivoCancelamento = 1 });
                var b = db.TAB_PreVenda.Add(new TAB_PreVenda { CodEmpresas = BancoERP.CodEmpresa, Status = 2, Situacao = "N", DataInclusaoStatus = DateTime.Now.AddMinutes(-30), CodMotivoCancelamento = 1 });
                // One SaveChanges inserts the routine, its company link and both pre-sales, and
                // fills in the identity Cods read below.
                db.SaveChanges();
                cod = rotina.Cod;
                vencida = a.Cod;
                recente = b.Cod;
            }

            // The body is just the routine's code as a JSON number.
            var r = Enviar("api/RotinasAutomaticas/CancelamentoDocumentos", BancoERP.TokenRotinas, cod.ToString());

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                var cancelada = db.TAB_PreVenda.Single(p => p.Cod == vencida);
                Assert.Equal("C", cancelada.Situacao);
                Assert.Equal(3, cancelada.CodMotivoCancelamento);
                // The same fixed text is expected both as the cancellation reason and among the
                // pre-sale's interaction texts.
                Assert.Equal("Cancelado via rotinas automáticas", cancelada.MotivoCancelamento);
                Assert.Contains(db.TAB_PreVendaInteracoes.Where(i => i.CodPreVenda == vencida).Select(i => i.Texto).ToList(), t => t == "Cancelado via rotinas automáticas");
                // The pre-sale still within the limit keeps its situation "N".
                Assert.Equal("N", db.TAB_PreVenda.Single(p => p.Cod == recente).Situacao);
            }
        }

        [Fact]
        public void Fusion_InvoicedExpeditionOrder_IsReadUpToTheSend()
        {
            int cod;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // Raw SQL inserts an invoice, then an expedition of the test company in status 7,
                // then its items; the item insert uses MAX(Cod) to reach the rows just added.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Notas (NumeroNota, Serie, DataEmissao) VALUES (77, '1', GETDATE())");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Expedicao (CodEmpresas, CodExpedicaoStatus, Data) VALUES (@p0, 7, GETDATE())", BancoERP.CodEmpresa);
                // Inserts one item for each order numbered 501 already in the database; with no
                // such order, nothing is inserted.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_ExpedicaoItens (CodExpedicao, CodPedidos, CodProdutos, Quantidade, CodNotas) " +
                    "SELECT (SELECT MAX(Cod) FROM TAB_Expedicao), Cod, 1, 2, (SELECT MAX(Cod) FROM TAB_Notas) FROM TAB_Pedidos WHERE Numero = 501");
                // The insert and SCOPE_IDENTITY run in one batch, so the query returns the Cod of
                // the new Fusion routine, set for the same company and expedition status 7 as
                // above.
                cod = db.Database.SqlQuery<int>("INSERT INTO TAB_RotinasAutomaticasFusion (Login, Senha, CodEmpresas, CodExpedicaoStatus, TipoAmbiente) VALUES ('u', 'p', @p0, 7, 2); " +
                    "SELECT CAST(SCOPE_IDENTITY() AS int)", BancoERP.CodEmpresa).Single();
            }

            var r = Enviar("api/RotinasAutomaticas/Fusion", BancoERP.TokenRotinas, cod.ToString());

            // The order is read with its customer's e-mails and phones; no Fusion service address is set, so the send stops
            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            // Any Fusion log entry starting with that text passes, including entries left by
            // earlier tests in the same database.
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                Assert.Contains(db.TAB_RotinasAutomaticasLog.Where(l => l.Rotina == RotinaRotinasAutomaticas.IntegracaoFusion).Select(l => l.Descricao).ToList(),
                    d => d.StartsWith("Envio não realizado"));
        }

        [Fact]
        public void BotrixDataSet_UnknownExpression_IsRefused()
        {
            // No Botrix data-set expression is seeded for code 987654.
            var r = Enviar("api/RotinasAutomaticas/IntegracaoBotrixConjuntoDados", BancoERP.TokenRotinas, "987654");

            // The refusal comes back as a 500 whose body carries the error text.
            Assert.Equal(HttpStatusCode.InternalServerError, r.StatusCode);
            Assert.Contains("Expressão do Conjunto de dados não encontrada", r.Content.ReadAsStringAsync().Result);
        }
    }
}
