/*
 * Exercises message sending, store integrations, message templates, internal messages and order
 * messages against a real ERP database, plus one class that needs no server. Each server-backed
 * class creates its database and tables in the constructor behind existence checks, since xUnit
 * builds a fresh instance for every test. TabelasDoModelo derives most of those tables from the
 * Entity Framework store model. Tests that call out start an HttpListener on the loopback address
 * and serve requests on a background task. After the domain code returns, they assert on the
 * captured request and on what a new context reads back.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Core.Metadata.Edm;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Nota.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Message sending: a WhatsApp provider configured in the database, a template message sent
    /// through EnvioMensagem to the Cloud API stand-in's address on this machine (App.config), the
    /// contact and the history written back.
    /// </summary>
    public class MensagemTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// The port is fixed because the Cloud API address comes from App.config, and the first
        /// test asserts that this port is in that address before sending.
        /// </summary>
        private const int PortaWhatsapp = 47814;
        private readonly SqlServerStub _servidor;

        /// <summary>
        /// Creates by hand only the four tables the send touches. Their keys are identities, so
        /// inserted rows get their Cod from the server, and each statement is skipped when its
        /// table already exists.
        /// </summary>
        public MensagemTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // Runs on master, because ERP may not exist yet when the first test of the run
                // starts.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_ConfiguradorProvedores') IS NULL CREATE TABLE TAB_ConfiguradorProvedores (Cod int IDENTITY(1,1) PRIMARY KEY, TipoProvedor int NOT NULL, HabilitarEnvioSMSLongo bit NOT NULL, Descricao varchar(100) NULL, TipoAmbiente int NOT NULL, Token varchar(500) NULL, Usuario varchar(100) NULL, Senha varchar(100) NULL, PhoneNumberId varchar(100) NULL, WhatsappBusinessId varchar(100) NULL, AccessToken varchar(500) NULL, IdAplicativo varchar(100) NULL, RespostaPadrao varchar(1000) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_ProvedoresContatos') IS NULL CREATE TABLE TAB_ProvedoresContatos (Cod int IDENTITY(1,1) PRIMARY KEY, Descricao varchar(100) NULL, Numero varchar(20) NULL, OrigemContato tinyint NOT NULL, CodFuncionarios int NULL, CodTelefones int NULL, CodClientes int NULL, CodUsuarios int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_MensagensProvedores') IS NULL CREATE TABLE TAB_MensagensProvedores (Cod int IDENTITY(1,1) PRIMARY KEY, IdMensagemMeta varchar(200) NULL, ConteudoMensagem varchar(max) NULL, Erro varchar(max) NULL, MensagemRecebida bit NOT NULL, CaminhoArquivo varchar(500) NULL, DataEnvio datetime NOT NULL, NomeArquivo varchar(200) NULL, CodUsuarios int NULL, CodProvedoresContatos int NULL, CodTemplatesMensagens int NULL, CodConfiguradorProvedores int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_MensagensProvedoresErros') IS NULL CREATE TABLE TAB_MensagensProvedoresErros (Cod int IDENTITY(1,1) PRIMARY KEY, Descricao varchar(max) NULL, Data datetime NOT NULL)");
            }
        }

        private DataBaseEntities Abrir()
        {
            var db = new DataBaseEntities(_servidor.ConnectionString("ERP"));
            // Cod 7 is the user the send writes into the history row, as the first test's last
            // assertion shows.
            db.SessionUser = new SessionUser { Cod = 7, CodigoCliente = 42 };
            return db;
        }

        /// <summary>
        /// Inserts a WhatsApp provider through parameterised SQL and returns its Cod. Its
        /// PhoneNumberId becomes the path segment of the send (/v18.0/5511/messages) and its
        /// AccessToken the Bearer value, and both are checked against the captured request.
        /// </summary>
        private int ProvedorWhatsapp(DataBaseEntities db)
        {
            db.Database.ExecuteSqlCommand("INSERT INTO TAB_ConfiguradorProvedores (TipoProvedor, HabilitarEnvioSMSLongo, Descricao, TipoAmbiente, PhoneNumberId, WhatsappBusinessId, AccessToken) VALUES (@p0, 0, 'WhatsApp da loja', @p1, '5511', 'waba-1', 'tk-loja')",
                (int)TipoProvedor.Whatsapp, (int)Repositorio.ModelERP.TipoAmbienteProvedor.Producao);
            // The highest Cod is taken as the row just inserted. That holds while the identity
            // only grows and no other insert runs in between.
            return db.TAB_ConfiguradorProvedores.Max(p => p.Cod);
        }

        /// <summary>
        /// Builds a template send. The {{1}} placeholder in the content is filled from the first
        /// entry of ComponentesTemplate, and the stored history holds the filled text.
        /// </summary>
        private static ParametrosEnvioMensagem Mensagem(int codProvedor, string telefone)
        {
            return new ParametrosEnvioMensagem
            {
                TelefoneDestinatario = telefone,
                ConteudoMensagem = "Olá {{1}}, seu pedido saiu para entrega.",
                OrigemContato = OrigemContato.Avulso,
                Whatsapp = new ConfiguracoesWhatsapp { NomeTemplate = "pedido_enviado", CodConfiguradorProvedores = codProvedor, ComponentesTemplate = new List<string> { "Maria" } }
            };
        }

        [Fact]
        public void MensagemWhatsappSaiPeloProvedorConfiguradoEFicaNoHistorico()
        {
            // A test that made a web request may have left the web application's settings in place: the
            // Cloud API address is this run's (App.config), never the default one outside.
            if (System.Configuration.ConfigurationManager.AppSettings["WhatsAppCloudApiUrl"] == null)
                typeof(System.Configuration.ConfigurationManager).GetField("configSystem", System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic)
                    .SetValue(null, Activator.CreateInstance(typeof(System.Configuration.ConfigurationManager).Assembly.GetType("System.Configuration.ClientConfigurationSystem"), true));
            // Fails before any request is made if the URL does not point at the local listener's
            // port, so the send can only reach this test.
            Assert.Equal($"http://127.0.0.1:{PortaWhatsapp}/v18.0/", System.Configuration.ConfigurationManager.AppSettings["WhatsAppCloudApiUrl"]);
            // The listener is started before the send, so the request has something to connect to.
            var ouvinte = new HttpListener();
            ouvinte.Prefixes.Add($"http://127.0.0.1:{PortaWhatsapp}/");
            ouvinte.Start();
            try
            {
                string caminho = null, corpo = null, autorizacao = null;
                // Serves exactly one request on a background thread and copies its path,
                // Authorization header and body into the locals. Those locals are read only after
                // Wait succeeds.
                var atendimento = Task.Run(() =>
                {
                    var contexto = ouvinte.GetContext();
                    caminho = contexto.Request.Url.AbsolutePath;
                    autorizacao = contexto.Request.Headers["Authorization"];
                    using (var leitor = new StreamReader(contexto.Request.InputStream, Encoding.UTF8))
                        corpo = leitor.ReadToEnd();
                    // The id in messages[0] is the value later expected in IdMensagemMeta.
                    var resposta = Encoding.UTF8.GetBytes("{\"messages\":[{\"id\":\"wamid.901\"}]}");
                    contexto.Response.ContentType = "application/json";
                    contexto.Response.OutputStream.Write(resposta, 0, resposta.Length);
                    contexto.Response.Close();
                });

                int codProvedor;
                using (var db = Abrir())
                {
                    codProvedor = ProvedorWhatsapp(db);
                    // The phone goes in with parentheses, a space and a dash. Both the captured
                    // body and the saved contact hold 5511987654321, the bare digits with 55 in
                    // front.
                    new EnvioMensagem(TipoProvedor.Whatsapp, new ConfiguracoesEnvioMensagem(codProvedor), db).EnviarMensagem(Mensagem(codProvedor, "(11) 98765-4321"));
                }

                // If no request arrives within 30 seconds, Wait returns false and the test fails.
                // Closing the listener in finally then ends the blocked GetContext.
                Assert.True(atendimento.Wait(TimeSpan.FromSeconds(30)));
                Assert.Equal("/v18.0/5511/messages", caminho);
                Assert.Equal("Bearer tk-loja", autorizacao);
                Assert.Contains("5511987654321", corpo);
                Assert.Contains("pedido_enviado", corpo);

                // A fresh context reads the contact and the history from the database rather than
                // from what the sending context tracked.
                using (var db = Abrir())
                {
                    var contato = db.TAB_ProvedoresContatos.Single(c => c.Numero == "5511987654321");
                    Assert.Equal(OrigemContato.Avulso, contato.OrigemContato);
                    // Single requires exactly one history row for the contact. That row holds the
                    // reply's id, the filled text, the provider and the session user.
                    var historico = db.TAB_MensagensProvedores.Single(m => m.CodProvedoresContatos == contato.Cod);
                    Assert.Equal("wamid.901", historico.IdMensagemMeta);
                    Assert.Equal("Olá Maria, seu pedido saiu para entrega.", historico.ConteudoMensagem);
                    Assert.Equal(codProvedor, historico.CodConfiguradorProvedores);
                    Assert.Equal(7, historico.CodUsuarios);
                }
            }
            finally
            {
                // Releases the fixed port even when an assertion above fails.
                ouvinte.Close();
            }
        }

        /// <summary>
        /// A number with no area code is refused before anything is sent. The exception says the
        /// format is invalid, exactly one error row is added and no contact is kept.
        /// </summary>
        [Fact]
        public void NumeroInvalidoNaoSaiEFicaNosErros()
        {
            using (var db = Abrir())
            {
                var codProvedor = ProvedorWhatsapp(db);
                // Counted before the call, because the shared database may already hold error rows
                // from other runs or tests.
                var antes = db.TAB_MensagensProvedoresErros.Count();

                var erro = Assert.Throws<RegraDeNegocioException>(() => new EnvioMensagem(TipoProvedor.Whatsapp, new ConfiguracoesEnvioMensagem(codProvedor), db).EnviarMensagem(Mensagem(codProvedor, "3333-4444")));

                Assert.Contains("formato inválido", erro.Message);
                Assert.Equal(antes + 1, db.TAB_MensagensProvedoresErros.Count());
                // EndsWith finds the number whether or not a prefix had been put in front of it.
                Assert.False(db.TAB_ProvedoresContatos.Any(c => c.Numero.EndsWith("33334444")));
            }
        }

        [Fact]
        public void ProvedorDeOutroTipoNaoServeParaWhatsapp()
        {
            using (var db = Abrir())
            {
                // A provider of another type is inserted and then asked for as WhatsApp. The
                // EnvioMensagem constructor itself throws, before any message is built.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_ConfiguradorProvedores (TipoProvedor, HabilitarEnvioSMSLongo, Descricao, TipoAmbiente) VALUES (@p0, 0, 'SMS', 2)", (int)TipoProvedor.Zenvia);
                var codSms = db.TAB_ConfiguradorProvedores.Max(p => p.Cod);

                var erro = Assert.Throws<RegraDeNegocioException>(() => new EnvioMensagem(TipoProvedor.Whatsapp, new ConfiguracoesEnvioMensagem(codSms), db));
                Assert.Contains("Provedor Whatsapp não encontrado", erro.Message);
            }
        }
    }

    /// <summary>
    /// A store's access token renewed through its platform (TrayCommerce, whose address is the
    /// store's own WebService, here a listener on this machine) and written back to the store.
    /// </summary>
    public class RenovacaoTokenTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        /// <summary>
        /// These tables come from the model through TabelasDoModelo, so their columns match what
        /// the entities save. Each one is created only when missing.
        /// </summary>
        public RenovacaoTokenTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_ECommerce));
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_Empresas));
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_ConfiguradorGeral));
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_ProdutosECommerce));
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_FinanceiroTitulos));
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_FinanceiroTitulosECommerce));
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_ClientesECommerce));
            }
        }

        private DataBaseEntities Abrir()
        {
            var db = new DataBaseEntities(_servidor.ConnectionString("ERP"));
            db.SessionUser = new SessionUser { Cod = 7, CodigoCliente = 42 };
            return db;
        }

        /// <summary>
        /// Binds a socket to port 0 so the system picks a free port, reads the port and releases
        /// it. The HttpListener that the test starts next then takes that port.
        /// </summary>
        private static int PortaLivre()
        {
            var l = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
            l.Start();
            var porta = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return porta;
        }

        /// <summary>
        /// The company is saved first so that its identity Cod exists for the store's CodEmpresas.
        /// The store's WebService points at the listener, so every platform call in the test lands
        /// there. Returns the store's Cod.
        /// </summary>
        private int Loja(DataBaseEntities db, string webService, string accessToken, string refreshToken)
        {
            var empresa = new Repositorio.ModelERP.TAB_Empresas { Descricao = "Loja Centro", Ativo = true, AbreviaturaEmpresa = "LC", Email = "loja@exemplo.com" };
            db.TAB_Empresas.Add(empresa);
            db.SaveChanges();
            var loja = new Repositorio.ModelERP.TAB_ECommerce
            {
                CodEmpresas = empresa.Cod,
                Descricao = "Loja virtual",
                Tipo = Repositorio.ModelERP.TipoECommerce.TrayCommerce,
                WebService = webService,
                ConsumerKeyTrayCommerce = "ck-1",
                ConsumerSecretTrayCommerce = "cs-1",
                Code = "autorizacao-1",
                AccessTokenTrayCommerce = accessToken,
                RefreshTokenTrayCommerce = refreshToken
            };
            db.TAB_ECommerce.Add(loja);
            db.SaveChanges();
            return loja.Cod;
        }

        /// <summary>
        /// Serves one request and returns it as the method, the path with its query, and the body,
        /// joined by spaces. For example, the result starts with "POST /auth/ " followed by the
        /// form body, which is why the tests use StartsWith with the trailing space.
        /// </summary>
        private static Task<string> Atender(HttpListener ouvinte, string resposta)
        {
            return Task.Run(() =>
            {
                var contexto = ouvinte.GetContext();
                string pedido;
                using (var leitor = new StreamReader(contexto.Request.InputStream, Encoding.UTF8))
                    pedido = contexto.Request.HttpMethod + " " + contexto.Request.Url.PathAndQuery + " " + leitor.ReadToEnd();
                var bytes = Encoding.UTF8.GetBytes(resposta);
                contexto.Response.ContentType = "application/json";
                contexto.Response.OutputStream.Write(bytes, 0, bytes.Length);
                contexto.Response.Close();
                return pedido;
            });
        }

        [Fact]
        public void LojaSemTokenPedeAutorizacaoEGuardaOsTokens()
        {
            var porta = PortaLivre();
            var ouvinte = new HttpListener();
            ouvinte.Prefixes.Add($"http://127.0.0.1:{porta}/");
            ouvinte.Start();
            try
            {
                // The reply is set up before the call, so the single request served gets the token
                // pair.
                var atendimento = Atender(ouvinte, "{\"access_token\":\"at-novo\",\"refresh_token\":\"rt-novo\"}");
                int cod;
                using (var db = Abrir())
                {
                    cod = Loja(db, $"http://127.0.0.1:{porta}", null, null);
                    // With no tokens stored, the store asks for a new pair by POST to /auth/ with
                    // its consumer key and authorization code, then saves the returned pair.
                    new RenovacaoToken(db).GeraTokenEcommerce(cod, "", null);
                }

                Assert.True(atendimento.Wait(TimeSpan.FromSeconds(30)));
                Assert.StartsWith("POST /auth/ ", atendimento.Result);
                Assert.Contains("consumer_key=ck-1", atendimento.Result);
                Assert.Contains("code=autorizacao-1", atendimento.Result);

                // A new context shows that both tokens reached the database.
                using (var db = Abrir())
                {
                    var loja = db.TAB_ECommerce.Find(cod);
                    Assert.Equal("at-novo", loja.AccessTokenTrayCommerce);
                    Assert.Equal("rt-novo", loja.RefreshTokenTrayCommerce);
                }
            }
            finally
            {
                ouvinte.Close();
            }
        }

        /// <summary>
        /// Two rows link product 77 to the same MercadoLivre-type store. Changing the listing
        /// status is refused with the duplicate message, and afterwards neither row has left
        /// active.
        /// </summary>
        [Fact]
        public void AnuncioDeProdutoLigadoDuasVezesALojaDoMercadoLivreNaoMudaDeStatus()
        {
            using (var db = Abrir())
            {
                var empresa = new Repositorio.ModelERP.TAB_Empresas { Descricao = "Loja Norte", Ativo = true };
                db.TAB_Empresas.Add(empresa);
                db.SaveChanges();
                var loja = new Repositorio.ModelERP.TAB_ECommerce
                {
                    CodEmpresas = empresa.Cod,
                    Descricao = "Mercado Livre",
                    Tipo = Repositorio.ModelERP.TipoECommerce.MercadoLivre,
                    AppIDMercadoLivre = "app-1",
                    ClientSecretMercadoLivre = "cs-ml",
                    UrlRedirecionamentoMercadoLivre = "http://127.0.0.1/retorno",
                    AccessTokenMercadoLivre = "at-ml",
                    RefreshTokenMercadoLivre = "rt-ml"
                };
                db.TAB_ECommerce.Add(loja);
                db.SaveChanges();
                var primeiro = new Repositorio.ModelERP.TAB_ProdutosECommerce { CodECommerce = loja.Cod, CodProdutos = 77, StatusAnuncioIntegracao = "active" };
                db.TAB_ProdutosECommerce.Add(primeiro);
                db.TAB_ProdutosECommerce.Add(new Repositorio.ModelERP.TAB_ProdutosECommerce { CodECommerce = loja.Cod, CodProdutos = 77, StatusAnuncioIntegracao = "active" });
                db.SaveChanges();

                var erro = Assert.Throws<RegraDeNegocioException>(() => new RegrasDeNegocio.IntegracaoEcommerces.Produtos.AlterarStatusAnuncio(db).Alterar(loja.Cod, primeiro.Cod, "MLB123", "paused", 77));
                Assert.Contains("mais de um produto do ML", erro.Message);
            }

            // Re-read in a new context, so the check sees only what was saved.
            using (var db = Abrir())
                Assert.All(db.TAB_ProdutosECommerce.Where(p => p.CodProdutos == 77).ToList(), p => Assert.Equal("active", p.StatusAnuncioIntegracao));
        }

        [Fact]
        public void TituloIntegradoFicaVinculadoALojaComADataDaIntegracao()
        {
            using (var db = Abrir())
            {
                // The store gets tokens and a WebService where this test starts no listener.
                var cod = Loja(db, "http://127.0.0.1:9", "at-1", "rt-1");
                var titulo = new Repositorio.ModelERP.TAB_FinanceiroTitulos { Numero = "9001-1", Valor = 120m };
                db.TAB_FinanceiroTitulos.Add(titulo);
                db.SaveChanges();

                // The configuration is read from the saved store and handed to the title
                // integration.
                var configuracao = new ConfiguracaoEcommerce(cod, db).RetornaConfiguracao();
                new RegrasDeNegocio.IntegracaoEcommerces.Titulos.IntegrarTitulos(configuracao, db).Integrar(new List<int> { titulo.Cod }, OrigemIntegracao.Modal, cod);

                // Exactly one link row exists for the title. It is tied to the store, carries an
                // integration date and has no error text.
                var vinculo = db.TAB_FinanceiroTitulosECommerce.Single(v => v.CodFinanceiroTitulos == titulo.Cod);
                Assert.Equal(cod, vinculo.CodECommerce);
                Assert.NotNull(vinculo.DataIntegracao);
                Assert.Null(vinculo.ErroIntegracao);

                // Twenty-six codes, one more than the 25 the message names, are refused as a
                // whole.
                var excesso = Assert.Throws<RegraDeNegocioException>(() => new RegrasDeNegocio.IntegracaoEcommerces.Titulos.IntegrarTitulos(configuracao, db).Integrar(Enumerable.Range(1, 26).ToList(), OrigemIntegracao.Modal, cod));
                Assert.Contains("no máximo 25 diferentes títulos", excesso.Message);
            }
        }

        [Fact]
        public void TokenExpiradoSaiERenovaPeloRefreshToken()
        {
            var porta = PortaLivre();
            var ouvinte = new HttpListener();
            ouvinte.Prefixes.Add($"http://127.0.0.1:{porta}/");
            ouvinte.Start();
            try
            {
                var atendimento = Atender(ouvinte, "{\"access_token\":\"at-2\",\"refresh_token\":\"rt-2\"}");
                int cod;
                using (var db = Abrir())
                {
                    cod = Loja(db, $"http://127.0.0.1:{porta}", "at-velho", "rt-1");
                    // With an access token already stored, RemoveTokenExpirado renews through GET
                    // /auth with the stored refresh token in the query, then saves the new pair.
                    new RenovacaoToken(db).RemoveTokenExpirado(cod, "");
                }

                Assert.True(atendimento.Wait(TimeSpan.FromSeconds(30)));
                Assert.StartsWith("GET /auth?refresh_token=rt-1 ", atendimento.Result);

                using (var db = Abrir())
                {
                    var loja = db.TAB_ECommerce.Find(cod);
                    Assert.Equal("at-2", loja.AccessTokenTrayCommerce);
                    Assert.Equal("rt-2", loja.RefreshTokenTrayCommerce);
                }
            }
            finally
            {
                ouvinte.Close();
            }
        }

        [Fact]
        public void TokenQueFalhaComThreadAnuladaFicaVazioSemNovoPedido()
        {
            var porta = PortaLivre();
            var ouvinte = new HttpListener();
            ouvinte.Prefixes.Add($"http://127.0.0.1:{porta}/");
            ouvinte.Start();
            try
            {
                // The first request fails with the aborted-thread message, any later one gets new tokens
                var pedidos = new List<string>();
                // The loop ends only when ouvinte.Close makes GetContext throw. Each request is
                // recorded before its reply is written, so pedidos is complete by the time the
                // call returns.
                Task.Run(() =>
                {
                    while (true)
                    {
                        var contexto = ouvinte.GetContext();
                        pedidos.Add(contexto.Request.HttpMethod + " " + contexto.Request.Url.PathAndQuery);
                        contexto.Response.StatusCode = pedidos.Count == 1 ? 500 : 200;
                        var bytes = Encoding.UTF8.GetBytes(pedidos.Count == 1 ? "O thread estava sendo anulado." : "{\"access_token\":\"at-3\",\"refresh_token\":\"rt-3\"}");
                        contexto.Response.OutputStream.Write(bytes, 0, bytes.Length);
                        contexto.Response.Close();
                    }
                });
                int cod;
                using (var db = Abrir())
                {
                    cod = Loja(db, $"http://127.0.0.1:{porta}", "at-velho", "rt-1");
                    // The store already has tokens, so GeraTokenEcommerce takes the refresh path
                    // by GET, not the POST used for a store without tokens.
                    new RenovacaoToken(db).GeraTokenEcommerce(cod, "", null);
                }

                // Exactly one refresh request is made: the aborted-thread failure brings no second
                // request, and both tokens are then stored as empty strings.
                Assert.Equal(new[] { "GET /auth?refresh_token=rt-1" }, pedidos);
                using (var db = Abrir())
                {
                    var loja = db.TAB_ECommerce.Find(cod);
                    Assert.Equal("", loja.AccessTokenTrayCommerce);
                    Assert.Equal("", loja.RefreshTokenTrayCommerce);
                }
            }
            finally
            {
                ouvinte.Close();
            }
        }
    }

    /// <summary>
    /// WhatsApp message templates imported from the provider and offered to the sending setup
    /// only while active.
    /// </summary>
    public class TemplatesMensagemTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public TemplatesMensagemTests(SqlServerStub servidor)
        {
            // Only the two template tables are needed; both are built from the model and kept when
            // present.
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_TemplatesMensagens));
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_TemplatesMensagensComponentes));
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Builds a template for provider 3 unless another is given. The body uses {{1}} and has
        /// one variable component for it. IDTemplateWhatsapp and Descricao derive from the name,
        /// e.g. pedido_enviado gives wa-pedido_enviado.
        /// </summary>
        private static MV_TemplatesMensagens Template(string nome, StatusTemplate status, int codProvedor = 3) => new MV_TemplatesMensagens
        {
            CodConfiguradorProvedores = codProvedor,
            Nome = nome,
            Descricao = "Aviso de " + nome,
            Corpo = "Olá {{1}}, seu pedido foi enviado.",
            Categoria = CategoriaTemplate.Utility,
            Status = status,
            IDTemplateWhatsapp = "wa-" + nome,
            Componentes = new List<MV_ComponenteTemplate> { new MV_ComponenteTemplate { Nome = "{{1}}", Valor = "Maria", TipoComponente = TipoComponenteTemplate.Variavel } }
        };

        [Fact]
        public void SoTemplatesAtivosDoProvedorVaoParaOEnvio()
        {
            using (var db = Abrir())
            {
                var gravar = new GravarTemplate(db);
                // Four templates with four different statuses are saved for the same provider.
                gravar.Gravar(Template("pedido_enviado", StatusTemplate.AtivoAltaQualidade), true, true);
                gravar.Gravar(Template("pedido_pausado", StatusTemplate.Pausado), true, true);
                gravar.Gravar(Template("pedido_rejeitado", StatusTemplate.Rejeitado), true, true);
                gravar.Gravar(Template("pedido_em_analise", StatusTemplate.EmAnalise), true, true);
            }

            using (var db = Abrir())
            {
                // The query for provider 3 returns the active and the paused template and leaves
                // out the rejected and the under-review ones. Each item's Descricao holds the
                // template's name. Sorting keeps the comparison independent of query order.
                var combo = new ConsultarTemplates(db).ConsultarTemplatesProvedor(3).Select(t => t.Descricao).OrderBy(n => n).ToList();
                Assert.Equal(new[] { "pedido_enviado", "pedido_pausado" }, combo);

                // The component is saved with its value and reached through its template's name.
                var componente = db.TAB_TemplateMensagensComponentes.Single(c => c.TAB_TemplatesMensagens.Nome == "pedido_enviado");
                Assert.Equal("Maria", componente.Valor);
            }
        }

        [Fact]
        public void TemplateComNomeRepetidoOuComEspacoERecusado()
        {
            using (var db = Abrir())
            {
                // The first save under provider 4 succeeds. A second save with the same name is
                // refused, and a name with a space is refused with its own message.
                new GravarTemplate(db).Gravar(Template("boleto_gerado", StatusTemplate.AtivoQualidadePendente, 4), true, true);

                var repetido = Assert.Throws<RegraDeNegocioException>(() => new GravarTemplate(db).Gravar(Template("boleto_gerado", StatusTemplate.AtivoQualidadePendente, 4), true, true));
                Assert.Contains("Já existe um template cadastrado com o nome boleto_gerado", repetido.Message);

                var comEspaco = Assert.Throws<RegraDeNegocioException>(() => new GravarTemplate(db).Gravar(Template("boleto vencido", StatusTemplate.AtivoQualidadePendente, 4), true, true));
                Assert.Contains("não deve conter espaços", comEspaco.Message);
            }
        }
    }

    /// <summary>
    /// Which document messages go out: the operation's "sends message" flag, and, for a setup
    /// tied to a document status, only a document in that status whose status just changed.
    /// </summary>
    public class MensagemEspecificaTests
    {
        /// <summary>
        /// With a null CodStatusFinalidade the setup serves any document status. A value ties the
        /// setup to that status, as the second test shows.
        /// </summary>
        private static MV_ConfiguracaoEnvioMensagemProvedores Configuracao(int? codStatus) => new MV_ConfiguracaoEnvioMensagemProvedores
        {
            TipoProvedor = TipoProvedor.Zenvia,
            TextoMensagem = "Seu pedido mudou de situação.",
            CodStatusFinalidade = codStatus
        };

        /// <summary>
        /// NaturezaEnviaSMS is the flag the first test varies: true builds a message, while false
        /// and null both give null.
        /// </summary>
        private static RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Pedido Pedido(bool? naturezaEnviaSMS) =>
            new RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.Pedido { Cod = 10, CodClientes = 4, NaturezaEnviaSMS = naturezaEnviaSMS };

        [Fact]
        public void PedidoDeOperacaoQueEnviaRecebeOTextoConfigurado()
        {
            // Uses ContextoSemServidor.Abrir, so this class takes no SqlServerStub fixture.
            using (var db = ContextoSemServidor.Abrir())
            {
                var dados = new MV_MensagemEspecifica { Cod = 10, CodStatus = 2 };
                var envio = new MensagemEspecifica(db).MontaDadosEnvioMensagem(Pedido(true), dados, Configuracao(null));

                Assert.Equal("Seu pedido mudou de situação.", envio.ConteudoMensagem);
                Assert.Null(new MensagemEspecifica(db).MontaDadosEnvioMensagem(Pedido(false), dados, Configuracao(null)));
                Assert.Null(new MensagemEspecifica(db).MontaDadosEnvioMensagem(Pedido(null), dados, Configuracao(null)));
            }
        }

        [Fact]
        public void SetupDeUmStatusSoEnviaNaMudancaParaEle()
        {
            using (var db = ContextoSemServidor.Abrir())
            {
                var regra = new MensagemEspecifica(db);

                // Worked cases for a setup tied to status 5. Status 5 while editing with a status
                // change sends. Status 5 on a document not being edited sends. Status 5 while
                // editing without a change gives null. Status 4 with a change gives null because
                // it is not the setup's status.
                Assert.NotNull(regra.MontaDadosEnvioMensagem(Pedido(true), new MV_MensagemEspecifica { CodStatus = 5, AlterouStatus = true, EditandoDocumento = true }, Configuracao(5)));
                Assert.NotNull(regra.MontaDadosEnvioMensagem(Pedido(true), new MV_MensagemEspecifica { CodStatus = 5 }, Configuracao(5)));
                Assert.Null(regra.MontaDadosEnvioMensagem(Pedido(true), new MV_MensagemEspecifica { CodStatus = 5, EditandoDocumento = true }, Configuracao(5)));
                Assert.Null(regra.MontaDadosEnvioMensagem(Pedido(true), new MV_MensagemEspecifica { CodStatus = 4, AlterouStatus = true }, Configuracao(5)));
            }
        }
    }

    /// <summary>
    /// Internal messages between users: each recipient gets it in the inbox and the sender keeps a
    /// copy among the sent ones.
    /// </summary>
    public class MensagemInternaTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public MensagemInternaTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            // The user and message tables are built from the model and kept when present.
            using (var db = Abrir())
            {
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_Usuarios));
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelERP.TAB_Mensagens));
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void MensagemInternaChegaACadaDestinatarioEFicaNosEnviados()
        {
            // User 1 sends to users 2 and 3 with the first flag set and no e-mail addresses.
            using (var db = Abrir())
                new RegrasDeNegocio.Mensagens.EnviarMensagem(db).Enviar(1, "Inventário", "Contagem do estoque na sexta.", new List<int> { 2, 3 }, new List<string>(), true, false);

            using (var db = Abrir())
            {
                // Each recipient has one unread inbox row from user 1, ordered by recipient so the
                // comparison is stable. The sent box holds two rows with the subject, as many as
                // there are recipients.
                var recebidas = db.TAB_Mensagens.Where(m => m.TipoCaixaMensagem == Repositorio.ModelERP.TipoCaixaMensagem.CaixaEntrada).OrderBy(m => m.CodUsuariosDestinatario).ToList();
                Assert.Equal(new int?[] { 2, 3 }, recebidas.Select(m => m.CodUsuariosDestinatario));
                Assert.All(recebidas, m => Assert.Equal(1, m.CodUsuariosRemetente));
                Assert.All(recebidas, m => Assert.False(m.Lida));
                Assert.Equal(2, db.TAB_Mensagens.Count(m => m.TipoCaixaMensagem == Repositorio.ModelERP.TipoCaixaMensagem.Enviados && m.Assunto == "Inventário"));
            }
        }

        [Fact]
        public void MensagemSemFormaDeEnvioOuSemDestinatarioERecusada()
        {
            using (var db = Abrir())
            {
                // Both flags false gives the missing sending way error even when a recipient is
                // given.
                var semForma = Assert.Throws<RegraDeNegocioException>(() => new RegrasDeNegocio.Mensagens.EnviarMensagem(db).Enviar(1, "", "texto", new List<int> { 2 }, new List<string>(), false, false));
                Assert.Contains("Forma de envio não informada", semForma.Message);

                // The first flag with an empty user list gives the missing recipient error.
                var semDestinatario = Assert.Throws<RegraDeNegocioException>(() => new RegrasDeNegocio.Mensagens.EnviarMensagem(db).Enviar(1, "", "texto", new List<int>(), new List<string>(), true, false));
                Assert.Contains("Destinatário não informado", semDestinatario.Message);

                // The second flag with an address that has no @ gives the format error.
                var emailInvalido = Assert.Throws<RegraDeNegocioException>(() => new RegrasDeNegocio.Mensagens.EnviarMensagem(db).Enviar(1, "", "texto", new List<int>(), new List<string> { "compras.empresa" }, false, true));
                Assert.Contains("formato inválido", emailInvalido.Message);
            }
        }
    }

    /// <summary>
    /// An order's message: the company's sending setup for orders (the one of the order's status
    /// ahead of the one for any status), sent only when the order's operation is marked to send
    /// messages.
    /// </summary>
    public class MensagemPedidoTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public MensagemPedidoTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            // Seven tables come from the model: orders, operation natures, companies, clients,
            // employees, sending setups and providers.
            using (var db = Abrir())
            {
                foreach (var tabela in new[] { typeof(Repositorio.ModelERP.TAB_Pedidos), typeof(Repositorio.ModelERP.TAB_NaturezaOperacao), typeof(Repositorio.ModelERP.TAB_Empresas),
                                               typeof(Repositorio.ModelERP.TAB_Clientes), typeof(Repositorio.ModelERP.TAB_Funcionarios), typeof(Repositorio.ModelERP.TAB_ConfiguradorEnvioMensagem),
                                               typeof(Repositorio.ModelERP.TAB_ConfiguradorProvedores) })
                    TabelasDoModelo.Criar(db, tabela);
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Saves an operation nature whose EnviarSMS follows naturezaEnvia, then a company 1 order
        /// with the given Cod that points at it. Returns the order's Cod.
        /// </summary>
        private static int Pedido(DataBaseEntities db, int cod, bool naturezaEnvia)
        {
            var natureza = new Repositorio.ModelERP.TAB_NaturezaOperacao { Descricao = naturezaEnvia ? "Venda" : "Remessa", EnviarSMS = naturezaEnvia };
            db.TAB_NaturezaOperacao.Add(natureza);
            db.SaveChanges();
            var pedido = new Repositorio.ModelERP.TAB_Pedidos { Cod = cod, CodEmpresas = 1, CodNaturezaOperacao = natureza.Cod, Numero = 1500, Data = new DateTime(2024, 5, 2), ValorLiquido = 310.5m };
            db.TAB_Pedidos.Add(pedido);
            db.SaveChanges();
            return pedido.Cod;
        }

        /// <summary>
        /// Saves a provider and a company 1 setup for order content with no status, and returns the
        /// setup's Cod.
        /// </summary>
        private static int Configuracao(DataBaseEntities db)
        {
            var provedor = new Repositorio.ModelERP.TAB_ConfiguradorProvedores { TipoProvedor = TipoProvedor.Zenvia, Descricao = "SMS", TipoAmbiente = Repositorio.ModelERP.TipoAmbienteProvedor.Producao };
            db.TAB_ConfiguradorProvedores.Add(provedor);
            db.SaveChanges();
            var configuracao = new Repositorio.ModelERP.TAB_ConfiguradorEnvioMensagem { CodEmpresas = 1, CodConfiguradorProvedores = provedor.Cod, TipoConteudoMensagem = Repositorio.ModelERP.TipoConteudoMensagem.Pedido, TextoMensagem = "Recebemos seu pedido." };
            db.TAB_ConfiguradorEnvioMensagem.Add(configuracao);
            db.SaveChanges();
            return configuracao.Cod;
        }

        [Fact]
        public void PedidoDeOperacaoQueEnviaGanhaAMensagemDaConfiguracao()
        {
            using (var db = Abrir())
            {
                var codConfiguracao = Configuracao(db);
                var codEnvia = Pedido(db, 501, true);
                var codNaoEnvia = Pedido(db, 502, false);

                // The order under a sending nature gets the setup's text and the provider's type.
                var envio = new MensagemPedido(db).RetornaParametrosEnvioMensagem(new MV_MensagemEspecifica { Cod = codEnvia, CodEmpresas = 1, CodConfiguradorEnvioMensagem = codConfiguracao });
                Assert.Equal("Recebemos seu pedido.", envio.ParametrosEnvioMensagem.ConteudoMensagem);
                Assert.Equal(TipoProvedor.Zenvia, envio.EnvioMensagem.TipoProvedor);

                // The order under a non-sending nature still gets a result object, but its
                // ParametrosEnvioMensagem is null.
                var semEnvio = new MensagemPedido(db).RetornaParametrosEnvioMensagem(new MV_MensagemEspecifica { Cod = codNaoEnvia, CodEmpresas = 1, CodConfiguradorEnvioMensagem = codConfiguracao });
                Assert.Null(semEnvio.ParametrosEnvioMensagem);
            }
        }

        [Fact]
        public void SetupDoStatusDoPedidoVemAntesDoSetupSemStatusDaEmpresa()
        {
            using (var db = Abrir())
            {
                var provedor = new Repositorio.ModelERP.TAB_ConfiguradorProvedores { TipoProvedor = TipoProvedor.Zenvia, Descricao = "SMS", TipoAmbiente = Repositorio.ModelERP.TipoAmbienteProvedor.Producao };
                db.TAB_ConfiguradorProvedores.Add(provedor);
                db.SaveChanges();
                // The setup with no status is saved before the one for status 3, so the expected
                // result is not simply the first row saved. Company 2 keeps both apart from the
                // company 1 setups of the other test.
                db.TAB_ConfiguradorEnvioMensagem.Add(new Repositorio.ModelERP.TAB_ConfiguradorEnvioMensagem { CodEmpresas = 2, CodConfiguradorProvedores = provedor.Cod, TipoConteudoMensagem = Repositorio.ModelERP.TipoConteudoMensagem.Pedido, TextoMensagem = "Recebemos seu pedido." });
                db.SaveChanges();
                db.TAB_ConfiguradorEnvioMensagem.Add(new Repositorio.ModelERP.TAB_ConfiguradorEnvioMensagem { CodEmpresas = 2, CodConfiguradorProvedores = provedor.Cod, TipoConteudoMensagem = Repositorio.ModelERP.TipoConteudoMensagem.Pedido, CodStatusFinalidade = 3, TextoMensagem = "Seu pedido foi faturado." });
                db.SaveChanges();

                // Asking with status 3 returns the status 3 setup rather than the company's setup
                // for any status.
                var configuracao = new RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.PesquisarConfiguracaoEnvioMensagem(db).PesquisarConfiguracaoEnvioMensagemEmpresa(2, Repositorio.ModelERP.TipoConteudoMensagem.Pedido, codStatusFinalidade: 3);
                Assert.Equal("Seu pedido foi faturado.", configuracao.TextoMensagem);
            }
        }
    }

    /// <summary>
    /// Used by the constructors above to create each table they list from the Entity Framework
    /// model instead of from hand-written SQL.
    /// </summary>
    internal static class TabelasDoModelo
    {
        /// <summary>
        /// Creates the table an entity is mapped to, with the columns, types and key the model gives
        /// it, when it does not exist yet.
        /// </summary>
        public static void Criar(DataBaseEntities db, Type entidade)
        {
            // The store-space (SSpace) metadata gives SQL Server names and types, not the CLR
            // ones.
            var metadados = ((IObjectContextAdapter)db).ObjectContext.MetadataWorkspace;
            // Picks the one entity set whose store type or table is named like the CLR type, e.g.
            // TAB_Empresas. Single throws when none or several match.
            var conjunto = metadados.GetItems<EntityContainer>(DataSpace.SSpace).Single().BaseEntitySets.OfType<EntitySet>()
                .Single(s => s.ElementType.Name == entidade.Name || s.Table == entidade.Name);
            // The schema falls back to dbo and the table to the set name, and both are bracketed,
            // e.g. [dbo].[TAB_Empresas].
            string tabela = "[" + (conjunto.Schema ?? "dbo") + "].[" + (conjunto.Table ?? conjunto.Name) + "]";
            // Key member names in model order feed the PRIMARY KEY clause, which therefore also
            // handles composite keys.
            var chave = conjunto.ElementType.KeyMembers.Select(k => k.Name).ToList();

            var colunas = conjunto.ElementType.Properties.Select(p =>
            {
                // Turns a store property into a column type. A type whose name already ends in
                // (max) is kept, and a length gives e.g. varchar(100). An unbounded length gives
                // (max). A decimal or numeric gets its precision and scale, or 18 and 2 when
                // absent, so 5 and 2 give decimal(5,2).
                string tipo = p.TypeName;
                if (tipo.EndsWith("(max)")) { }
                else if (p.MaxLength.HasValue) tipo += "(" + p.MaxLength + ")";
                else if (p.IsMaxLength) tipo += "(max)";
                else if (tipo == "decimal" || tipo == "numeric") tipo += "(" + (p.Precision ?? 18) + "," + (p.Scale ?? 2) + ")";
                // Store-generated identity keys get IDENTITY(1,1), so rows saved without a Cod
                // receive one from the server.
                string identidade = p.IsStoreGeneratedIdentity ? " IDENTITY(1,1)" : "";
                // Nullability follows the model, so a property the model requires becomes NOT
                // NULL.
                return "[" + p.Name + "] " + tipo + identidade + (p.Nullable ? " NULL" : " NOT NULL");
            });

            // Nothing happens when the table already exists, even if its columns differ from the
            // model.
            string sql = "IF OBJECT_ID('" + tabela + "') IS NULL CREATE TABLE " + tabela + " (" + string.Join(", ", colunas) +
                ", PRIMARY KEY (" + string.Join(", ", chave.Select(c => "[" + c + "]")) + "))";
            db.Database.ExecuteSqlCommand(sql);
        }
    }
}
