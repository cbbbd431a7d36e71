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
    /// long in their status, on a pre-sale past the configured time and one still within it.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class RotinasApiTests
    {
        readonly HttpClient client;

        public RotinasApiTests(ServidorApi servidor) { client = servidor.Host.Client; }

        HttpResponseMessage Enviar(string url, string token, string corpo)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Post, url) { Content = new StringContent(corpo, System.Text.Encoding.UTF8, "application/json") };
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
            return client.SendAsync(pedido).Result;
        }

        [Fact]
        public void DocumentCancellation_PreSalePastItsTime_IsCancelledWithItsNote()
        {
            int cod, vencida, recente;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                var rotina = new TAB_RotinasAutomaticasCancelamentoDocumentos { TipoDocumento = TipoDocumento.PreVenda, HorarioExecucao = "06:00", TempoPermanenciaStatus = 2, CodMotivoCancelamento = 3, NaoEnviarAvisoFalha = true };
                rotina.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Add(new TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas { CodEmpresas = BancoERP.CodEmpresa });
                db.TAB_RotinasAutomaticasCancelamentoDocumentos.Add(rotina);
                var a = db.TAB_PreVenda.Add(new TAB_PreVenda { CodEmpresas = BancoERP.CodEmpresa, Status = 2, Situacao = "N", DataInclusaoStatus = DateTime.Now.AddHours(-5), CodMotivoCancelamento = 1 });
                var b = db.TAB_PreVenda.Add(new TAB_PreVenda { CodEmpresas = BancoERP.CodEmpresa, Status = 2, Situacao = "N", DataInclusaoStatus = DateTime.Now.AddMinutes(-30), CodMotivoCancelamento = 1 });
                db.SaveChanges();
                cod = rotina.Cod;
                vencida = a.Cod;
                recente = b.Cod;
            }

            var r = Enviar("api/RotinasAutomaticas/CancelamentoDocumentos", BancoERP.TokenRotinas, cod.ToString());

            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                var cancelada = db.TAB_PreVenda.Single(p => p.Cod == vencida);
                Assert.Equal("C", cancelada.Situacao);
                Assert.Equal(3, cancelada.CodMotivoCancelamento);
                Assert.Equal("Cancelado via rotinas automáticas", cancelada.MotivoCancelamento);
                Assert.Contains(db.TAB_PreVendaInteracoes.Where(i => i.CodPreVenda == vencida).Select(i => i.Texto).ToList(), t => t == "Cancelado via rotinas automáticas");
                Assert.Equal("N", db.TAB_PreVenda.Single(p => p.Cod == recente).Situacao);
            }
        }

        [Fact]
        public void BotrixDataSet_UnknownExpression_IsRefused()
        {
            var r = Enviar("api/RotinasAutomaticas/IntegracaoBotrixConjuntoDados", BancoERP.TokenRotinas, "987654");

            Assert.Equal(HttpStatusCode.InternalServerError, r.StatusCode);
            Assert.Contains("Expressão do Conjunto de dados não encontrada", r.Content.ReadAsStringAsync().Result);
        }
    }
}
