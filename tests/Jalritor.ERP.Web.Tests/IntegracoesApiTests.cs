using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using Jalritor.ERP.Dominio.ApiControllers;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Newtonsoft.Json.Linq;
using Xunit;
using ConciliadoraCartao = Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados.ConciliadoraCartao;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP: the card conciliation routine and the printing platform's
    /// order import, with input the code works on and with a request it rejects. Neither reaches an
    /// outside service.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class IntegracoesApiTests
    {
        const string TokenAuryn = "5b1c0e77-auryn";
        readonly HttpClient client;

        public IntegracoesApiTests(ServidorApi servidor) { client = servidor.Host.Client; }

        HttpResponseMessage Enviar(string url, string token, string corpo)
        {
            var pedido = new HttpRequestMessage(HttpMethod.Post, url) { Content = new StringContent(corpo, System.Text.Encoding.UTF8, "application/json") };
            if (token != null)
                pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
            return client.SendAsync(pedido).Result;
        }

        [Fact]
        public void CardConciliation_ConciliatorWithoutClient_RunEndsInAFailureNotice()
        {
            int cod;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                var rotina = db.TAB_RotinasAutomaticasConciliadoraCartoes.Add(new TAB_RotinasAutomaticasConciliadoraCartoes
                {
                    Descricao = "Conciliação Conciltec", ExpressaoCrontab = "0 2 * * *", ConciliadoraCartao = ConciliadoraCartao.Conciltec,
                    ChaveAcesso = "chave", DataBase = new DateTime(2026, 12, 1), NaoEnviarAvisoFalha = true
                });
                db.SaveChanges();
                cod = rotina.Cod;
            }

            var r = Enviar("api/RotinasAutomaticas/ConciliadoraCartoes", BancoERP.TokenRotinas, cod.ToString());

            // The conciliator's failure becomes the routine's failure notice; the request still succeeds
            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                Assert.Contains(db.TAB_RotinasAutomaticasLog.Select(l => l.Descricao).ToList(), d => d.Contains("Conciltec não disponível") && d.Contains("Conciliação Conciltec"));
                Assert.Null(db.TAB_RotinasAutomaticasConciliadoraCartoes.Single(x => x.Cod == cod).DataUltimaExecucao);
            }
        }

        [Fact]
        public void CardConciliation_UnknownRoutine_IsAServerError()
        {
            var r = Enviar("api/RotinasAutomaticas/ConciliadoraCartoes", BancoERP.TokenRotinas, "987654");

            Assert.Equal(HttpStatusCode.InternalServerError, r.StatusCode);
        }

        [Fact]
        public void AurynNotification_WithoutTheIntegrationsSettings_IsRefused()
        {
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                if (!db.TAB_TokenAPI.Any(t => t.Token == TokenAuryn))
                {
                    db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = 1, TipoAPI = TipoAPI.Integracao_Auryn, Token = TokenAuryn });
                    db.SaveChanges();
                }
            }

            // The notification carries the token in its body
            var r = Enviar("api/aurynimportacaoordemservico", null, new JObject { ["token"] = TokenAuryn, ["idOrdem"] = 5 }.ToString());

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("Configuração da integração Auryn não encontrada.", r.Content.ReadAsStringAsync().Result);
        }

        [Fact]
        public void AurynImport_TokenOfAnotherApi_IsUnauthorized()
        {
            var r = Enviar("api/aurynimportacao", BancoERP.TokenMobile, "{}");

            Assert.Equal(HttpStatusCode.Unauthorized, r.StatusCode);
        }

        [Fact]
        public void SigiXmlImport_TokenOfAnotherApi_IsUnauthorized()
        {
            var r = Enviar("api/sigiimportacaoxml", BancoERP.TokenMobile, "<OrdemServico/>");

            Assert.Equal(HttpStatusCode.Unauthorized, r.StatusCode);
        }
    

        [Fact]
        public void ECommerceSync_StoreWithoutNewOrders_AnswersTheNoNewOrdersMessage()
        {
            const string token = "e1c0a5f2-ecommerce";
            int loja;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = 1, TipoAPI = TipoAPI.Integracao_ECommerce, Token = token });
                var ecommerce = db.TAB_ECommerce.Add(new TAB_ECommerce { Tipo = TipoECommerce.PortalCliente, CodEmpresas = BancoERP.CodEmpresa });
                db.SaveChanges();
                loja = ecommerce.Cod;
            }
            // The body PDVSinc's e-commerce screen posts (a store of a type whose client lists no orders)
            string corpo = "[{\"Cod\":" + loja + ",\"StatusPedidoIntegrar\":[\"\"],\"IntegrarPedidos\":true,\"IntegrarProdutos\":false,\"DiasSincronizacaoPedidos\":15}]";

            var r = Enviar("api/v2/IntegracaoECommerce", token, corpo);
            var recusada = Enviar("api/v2/IntegracaoECommerce", BancoERP.TokenMobile, corpo);

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Equal("Não há novos pedidos para serem sincronizados.", r.Content.ReadAsStringAsync().Result);
            Assert.Equal(HttpStatusCode.Unauthorized, recusada.StatusCode);
        }
}
}
