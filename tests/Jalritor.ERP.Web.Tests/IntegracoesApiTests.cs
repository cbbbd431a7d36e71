/*
 * Drives integration routes of the shared host over HTTP and checks both their answers and the
 * rows they leave in the ERP database. Tests that need data seed it through DataBaseEntities, post
 * through Enviar with a bearer token or with none, and then read the database again to see what
 * the run changed. The store sync tests also start a local listener that answers the store's order
 * list and order details, so the sync reads orders from it. The class shares its host and database
 * with the other classes of the same xUnit collection, and xUnit does not run a collection's tests
 * in parallel.
 */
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
    /// outside service; the e-commerce sync reaches a store answering on 127.0.0.1.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class IntegracoesApiTests
    {
        /// <summary>
        /// Token the notification test registers. A fixed value lets a second run against the same
        /// database find the row already there.
        /// </summary>
        const string TokenAuryn = "5b1c0e77-auryn";
        readonly HttpClient client;

        public IntegracoesApiTests(ServidorApi servidor) { client = servidor.Host.Client; }

        /// <summary>
        /// Posts corpo to url as UTF-8 JSON and blocks on the answer. A null token sends no
        /// Authorization header at all, which the notification test needs because its token travels
        /// in the body.
        /// </summary>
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
            // The routine is saved before the call so that its generated Cod can be posted.
            int cod;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // NaoEnviarAvisoFalha keeps the expected failure to a log row only. The
                // description set here is the text the log is later checked to include.
                var rotina = db.TAB_RotinasAutomaticasConciliadoraCartoes.Add(new TAB_RotinasAutomaticasConciliadoraCartoes
                {
                    Descricao = "Conciliação Conciltec", ExpressaoCrontab = "0 2 * * *", ConciliadoraCartao = ConciliadoraCartao.Conciltec,
                    ChaveAcesso = "chave", DataBase = new DateTime(2026, 12, 1), NaoEnviarAvisoFalha = true
                });
                db.SaveChanges();
                cod = rotina.Cod;
            }

            // The body is only the routine's Cod, sent as a bare JSON number.
            var r = Enviar("api/RotinasAutomaticas/ConciliadoraCartoes", BancoERP.TokenRotinas, cod.ToString());

            // The conciliator's failure becomes the routine's failure notice; the request still succeeds
            Assert.Equal(HttpStatusCode.OK, r.StatusCode);
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // The log is searched across every routine's rows, so the description text is what
                // ties the message to this routine.
                Assert.Contains(db.TAB_RotinasAutomaticasLog.Select(l => l.Descricao).ToList(), d => d.Contains("Conciltec não disponível") && d.Contains("Conciliação Conciltec"));
                // The failed run leaves DataUltimaExecucao null.
                Assert.Null(db.TAB_RotinasAutomaticasConciliadoraCartoes.Single(x => x.Cod == cod).DataUltimaExecucao);
            }
        }

        [Fact]
        public void CardConciliation_UnknownRoutine_IsAServerError()
        {
            // 987654 is expected to match no routine, and the host answers 500 rather than a
            // handled refusal.
            var r = Enviar("api/RotinasAutomaticas/ConciliadoraCartoes", BancoERP.TokenRotinas, "987654");

            Assert.Equal(HttpStatusCode.InternalServerError, r.StatusCode);
        }

        [Fact]
        public void AurynNotification_WithoutTheIntegrationsSettings_IsRefused()
        {
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // The token row is added only when it is missing, so repeated runs on one database
                // do not add it twice.
                if (!db.TAB_TokenAPI.Any(t => t.Token == TokenAuryn))
                {
                    db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = 1, TipoAPI = TipoAPI.Integracao_Auryn, Token = TokenAuryn });
                    db.SaveChanges();
                }
            }

            // The notification carries the token in its body
            var r = Enviar("api/aurynimportacaoordemservico", null, new JObject { ["token"] = TokenAuryn, ["idOrdem"] = 5 }.ToString());

            // The token itself is of the right API type, so the 400 comes from the missing
            // integration settings.
            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            Assert.Contains("Configuração da integração Auryn não encontrada.", r.Content.ReadAsStringAsync().Result);
        }

        [Fact]
        public void AurynImport_TokenOfAnotherApi_IsUnauthorized()
        {
            // TokenMobile is of the mobile API type, and the import route answers 401 for it.
            var r = Enviar("api/aurynimportacao", BancoERP.TokenMobile, "{}");

            Assert.Equal(HttpStatusCode.Unauthorized, r.StatusCode);
        }

        [Fact]
        public void SigiXmlImport_TokenOfAnotherApi_IsUnauthorized()
        {
            // The XML import refuses the same wrong-type token with 401.
            var r = Enviar("api/sigiimportacaoxml", BancoERP.TokenMobile, "<OrdemServico/>");

            Assert.Equal(HttpStatusCode.Unauthorized, r.StatusCode);
        }
    

        [Fact]
        public void ECommerceSync_StoreWithoutNewOrders_AnswersTheNoNewOrdersMessage()
        {
            // The token is of the e-commerce API type, so the sync route accepts this caller.
            const string token = "e1c0a5f2-ecommerce";
            int loja;
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = 1, TipoAPI = TipoAPI.Integracao_ECommerce, Token = token });
                // The Cod of this store of the seeding company goes into the posted body.
                var ecommerce = db.TAB_ECommerce.Add(new TAB_ECommerce { Tipo = TipoECommerce.PortalCliente, CodEmpresas = BancoERP.CodEmpresa });
                db.SaveChanges();
                loja = ecommerce.Cod;
            }
            // The body PDVSinc's e-commerce screen posts (a store of a type whose client lists no orders)
            string corpo = "[{\"Cod\":" + loja + ",\"StatusPedidoIntegrar\":[\"\"],\"IntegrarPedidos\":true,\"IntegrarProdutos\":false,\"DiasSincronizacaoPedidos\":15}]";

            // The same body is sent twice. With the e-commerce token it reaches the sync; with the
            // mobile token it is refused at authorization. This shows the 400 below comes from the
            // sync itself.
            var r = Enviar("api/v2/IntegracaoECommerce", token, corpo);
            var recusada = Enviar("api/v2/IntegracaoECommerce", BancoERP.TokenMobile, corpo);

            Assert.Equal(HttpStatusCode.BadRequest, r.StatusCode);
            // The whole body is the plain message text, compared exactly.
            Assert.Equal("Não há novos pedidos para serem sincronizados.", r.Content.ReadAsStringAsync().Result);
            Assert.Equal(HttpStatusCode.Unauthorized, recusada.StatusCode);
        }

        [Fact]
        public void ECommerceSync_LojaIntegradaStore_SavesTheOrdersOfItsFirstPage()
        {
            const string token = "e1c0a5f2-lojaintegrada";
            // This is a string.Format template for one order: {0} becomes the order number, and
            // the doubled braces come out as single JSON braces. The listener answers by path. Any
            // path outside the search gets this detail; for example, Substring(15, 4) of
            // /api/v1/pedido/7001 is 7001. A search without limit=20&offset=0& gets an empty page
            // at offset 20. The first page lists orders 7001 and 7002 with a total count of 2.
            const string detalhe = "{{\"numero\":{0},\"data_criacao\":\"2026-03-02T10:00:00\",\"valor_total\":\"30.00\",\"valor_desconto\":\"0.00\",\"envios\":[],\"pagamentos\":[],"
                + "\"situacao\":{{\"id\":2,\"nome\":\"Pago\"}},\"cliente\":{{\"nome\":\"Fazenda Boa Vista\",\"cpf\":\"111.222.333-44\"}},"
                + "\"endereco_entrega\":{{\"endereco\":\"Rua Um\",\"cidade\":\"Passo Fundo\",\"estado\":\"RS\"}},"
                + "\"itens\":[{{\"nome\":\"Semente\",\"produto\":\"/api/v1/produto/77\",\"quantidade\":\"3.000\",\"preco_venda\":\"10.00\"}}]}}";
            // The store's order list: at most 20 a query, from the offset asked for
            using (var loja = new Jalritor.Integracoes.Tests.ServidorLocal((metodo, caminho) =>
                !caminho.StartsWith("/api/v1/pedido/search") ? Tuple.Create(200, string.Format(detalhe, caminho.Substring(15, 4)))
                : !caminho.Contains("limit=20&offset=0&") ? Tuple.Create(200, "{\"meta\":{\"limit\":20,\"offset\":20,\"total_count\":2},\"objects\":[]}")
                : Tuple.Create(200, "{\"meta\":{\"limit\":20,\"offset\":0,\"total_count\":2},\"objects\":[{\"numero\":7001,\"situacao\":{\"id\":2}},{\"numero\":7002,\"situacao\":{\"id\":2}}]}")))
            {
                int cod;
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = 1, TipoAPI = TipoAPI.Integracao_ECommerce, Token = token });
                    // WebService is the listener's Url followed by api/v1, so the store's requests
                    // reach the handler with paths under /api/v1.
                    var ecommerce = db.TAB_ECommerce.Add(new TAB_ECommerce { Tipo = TipoECommerce.LojaIntegrada, IntegraCom = IntegraCom.Pedido, CodEmpresas = BancoERP.CodEmpresa, WebService = loja.Url + "api/v1", ChaveAPILojaIntegrada = "api", ChaveAplicacaoLojaIntegrada = "app" });
                    db.SaveChanges();
                    // The store's Cod must exist before the product link below can reference it.
                    cod = ecommerce.Cod;
                    // Links product 1 to store code 77, the number at the end of each order item's
                    // produto path.
                    db.TAB_ProdutosECommerce.Add(new TAB_ProdutosECommerce { CodProdutos = 1, CodECommerce = cod, CodigoProdutoIntegracao = "77" });
                    db.SaveChanges();
                }

                // The body has the same shape as in the previous test, with this store's Cod.
                var r = Enviar("api/v2/IntegracaoECommerce", token, "[{\"Cod\":" + cod + ",\"StatusPedidoIntegrar\":[\"\"],\"IntegrarPedidos\":true,\"IntegrarProdutos\":false,\"DiasSincronizacaoPedidos\":15}]");

                // The body is the count the sync reports: 2, for the two orders on the first page.
                Assert.Equal("2", r.Content.ReadAsStringAsync().Result);
                // Both of the existing customer found by the buyer's CPF
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    // The detail's CPF 111.222.333-44 is matched in its digits-only form,
                    // 11122233344.
                    int cliente = db.TAB_Clientes.Single(c => c.CPF == "11122233344").Cod;
                    // IntegracaoID holds the store's order number as text. Sorting keeps the
                    // comparison independent of the order in which rows were saved.
                    Assert.Equal(new[] { "7001", "7002" }, db.TAB_Pedidos.Where(p => p.CodECommerce == cod && p.CodClientes == cliente).Select(p => p.IntegracaoID).OrderBy(x => x).ToArray());
                }
            }
        }
}
}
