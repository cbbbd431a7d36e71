/*
 * Exercises the domain's writer and reader classes for automatic routines, general settings and
 * messages: a routine's log, a SQL routine refused on validation, a tax setting by NCM, document
 * messages, a message routine's tag mapping, a report routine's filters and an SMS provider's HTTP
 * call. The constructor makes sure the ERP database exists and creates six tables by hand with
 * just the columns these tests use, each guarded by IF OBJECT_ID so every test's constructor can
 * repeat it. Database tests seed, act and check in separate contexts; the SQL routine test uses
 * ContextoSemServidor in place of the ERP database, and the SMS test serves one request from an
 * HttpListener on a free loopback port.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.NCMFundoReformaRS;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.NCMFundoReformaRS.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MensagensDocumentos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MensagensDocumentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.DeParaEnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios.EnvioRelatoriosFiltrosParametros;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Automatic routines, general settings and messages: a routine's log line and a setting saved
    /// on the context over the SQL Server stand-in and read back, and an SMS sent through its
    /// provider to a listener on this machine.
    /// </summary>
    public class RotinasMensagensTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Class fixture giving the server's connection strings: with no argument for the default
        /// database, with "ERP" for the test database.
        /// </summary>
        private readonly SqlServerStub _servidor;

        public RotinasMensagensTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // Runs on the default connection because ERP may not exist yet; guarded so that
                // each test's constructor can repeat it.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // These tables are written out by hand, not taken from the model's script; every
                // statement is guarded, so tables and rows from earlier tests remain in place.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RotinasAutomaticasLog') IS NULL CREATE TABLE TAB_RotinasAutomaticasLog (Cod int IDENTITY(1,1) PRIMARY KEY, Rotina int NOT NULL, Data datetime NOT NULL, Descricao varchar(max) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_MensagensDocumentos') IS NULL CREATE TABLE TAB_MensagensDocumentos (Cod int IDENTITY(1,1) PRIMARY KEY, Finalidade int NOT NULL, Descricao varchar(500) NULL, CodigoGiaVA varchar(10) NULL, CodigoGiaVB varchar(10) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Auditoria') IS NULL CREATE TABLE TAB_Auditoria (Cod int IDENTITY(1,1) PRIMARY KEY, Acao varchar(15) NULL, Texto varchar(2000) NULL, Objeto varchar(100) NULL, Chave varchar(30) NULL, Pagina varchar(100) NULL, CodUsuarios int NOT NULL, CodigoUsuarioPortal int NULL, Data datetime NOT NULL, IP varchar(20) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RotinasAutomaticasEnvioMensagensDePara') IS NULL CREATE TABLE TAB_RotinasAutomaticasEnvioMensagensDePara (Cod int IDENTITY(1,1) PRIMARY KEY, ValorTag varchar(100) NULL, NomeComponente varchar(100) NULL, CodRotinasAutomaticasEnvioMensagens int NOT NULL, CodTemplatesMensagensComponentes int NOT NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_ConfiguradorGeralNCMFundoReformaRS') IS NULL CREATE TABLE TAB_ConfiguradorGeralNCMFundoReformaRS (Cod int IDENTITY(1,1) PRIMARY KEY, NCM varchar(10) NULL, CST varchar(3) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros') IS NULL CREATE TABLE TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros (Cod int IDENTITY(1,1) PRIMARY KEY, CodRotinasAutomaticasEnvioRelatorios int NOT NULL, CodFiltrosParametrosPersonalizados int NOT NULL, Valor nvarchar(max) NULL)");
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void LogDaRotinaGravadoVemPrimeiroNaConsulta()
        {
            // Takes the enum's first value, so the test depends on no particular member name.
            var rotina = Enum.GetValues(typeof(RotinaRotinasAutomaticas)).Cast<RotinaRotinasAutomaticas>().First();
            using (var db = Abrir())
            {
                // Two entries of the same routine an hour apart; the second one, "falha na
                // execução", is the later one.
                new GravarRotinasAutomaticasLog(db).Gravar(new MV_RotinasAutomaticasLog { Rotina = rotina, Data = new DateTime(2024, 3, 1, 8, 0, 0), Descricao = "primeira execução" }, true);
                new GravarRotinasAutomaticasLog(db).Gravar(new MV_RotinasAutomaticasLog { Rotina = rotina, Data = new DateTime(2024, 3, 1, 9, 0, 0), Descricao = "falha na execução" }, true);
            }

            using (var db = Abrir())
            {
                // The reader must list the newest entry first, so First() is the later of the two
                // even though it was saved last.
                var log = new ConsultarRotinasAutomaticasLog(db).CarregarDados().First();
                Assert.Equal("falha na execução", log.Descricao);
                Assert.Equal(rotina, log.Rotina);
                Assert.Equal(new DateTime(2024, 3, 1, 9, 0, 0), log.Data);
            }
        }

        [Fact]
        public void RotinaSQLComCronInvalidoESemAvisoDeFalhaERecusada()
        {
            // ContextoSemServidor in place of the ERP database: the save is expected to be refused
            // before anything would be written.
            using (var db = ContextoSemServidor.Abrir())
            {
                // In "0 25 * * *" the hour field is 25, outside 0–23, and no failure notice option
                // is set; both messages must come in one exception, so validation gathers its
                // errors before throwing.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarRotinasAutomaticasRotinasSQL(db).Gravar(new RotinasAutomaticasRotinasSQL { Descricao = "Limpa pré-vendas antigas", ExpressaoCrontab = "0 25 * * *", SQLExecutar = "DELETE FROM TAB_PreVenda WHERE 1 = 0" }, true));
                Assert.Contains("Expressão Crontab inválida.", erro.Message);
                Assert.Contains("Forma de aviso de falha não selecionado", erro.Message);
                // The refused entity must not be left Added in the change tracker, where a later
                // SaveChanges on the same context would insert it.
                Assert.Empty(db.ChangeTracker.Entries<TAB_RotinasAutomaticasRotinasSQL>());
            }
        }

        [Fact]
        public void NCMDoFundoGravadoEAlteradoVoltaDoBanco()
        {
            int cod;
            // Gravar returns the saved row; its Cod is then used both to edit the row and to look
            // it up.
            using (var db = Abrir())
                cod = new GravarNCMFundoReformaRS(db).Gravar(new MV_NCMFundoReformaRS { NCM = "31021010", CST = "000" }, true).Cod;

            // Edit = true with the saved Cod updates that row instead of adding one; only CST
            // changes, from 000 to 010.
            using (var db = Abrir())
                new GravarNCMFundoReformaRS(db).Gravar(new MV_NCMFundoReformaRS { Edit = true, Cod = cod, NCM = "31021010", CST = "010" }, true);

            using (var db = Abrir())
            {
                // Read back in a fresh context, so the values come from the table and not from a
                // tracked entity.
                var ncm = new PesquisarNCMFundoReformaRS(db).Pesquisar(cod);
                Assert.Equal("31021010", ncm.NCM);
                Assert.Equal("010", ncm.CST);

                // An edit aimed at a Cod 1000 past the saved one, which no row has, must be
                // refused with the writer's not-found message and not be turned into an insert.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarNCMFundoReformaRS(db).Gravar(new MV_NCMFundoReformaRS { Edit = true, Cod = cod + 1000, NCM = "1", CST = "000" }, true));
                Assert.Contains("não encontrando", erro.Message);
            }
        }

        [Fact]
        public void MensagemDeDocumentoRepetidaNaMesmaFinalidadeERecusada()
        {
            int cod;
            using (var db = Abrir())
            {
                // Saved with purpose EmissaoNotaFiscal and both GIA codes filled in, so the test
                // can see them dropped.
                var mensagem = new GravarMensagensDocumentos(db).Gravar(new MV_MensagensDocumentos { Descricao = "Produto isento conforme regulamento", Finalidade = MensagensDocumentosFinalidade.EmissaoNotaFiscal, CodigoGiaVA = "123", CodigoGiaVB = "456" }, true);
                cod = mensagem.Cod;
            }

            using (var db = Abrir())
            {
                // The tax-return codes are kept only for the fiscal settings' messages.
                var gravada = db.TAB_MensagensDocumentos.Single(m => m.Cod == cod);
                // The codes are stored as empty strings, not null and not the given "123" and
                // "456".
                Assert.Equal(string.Empty, gravada.CodigoGiaVA);
                Assert.Equal(string.Empty, gravada.CodigoGiaVB);

                // Same description and purpose with no codes: the duplicate check compares
                // description within the purpose, and the refusal leaves a single row with that
                // description.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarMensagensDocumentos(db).Gravar(new MV_MensagensDocumentos { Descricao = "Produto isento conforme regulamento", Finalidade = MensagensDocumentosFinalidade.EmissaoNotaFiscal }, true));
                Assert.Contains("já cadastrada", erro.Message);
                Assert.Equal(1, db.TAB_MensagensDocumentos.Count(m => m.Descricao == "Produto isento conforme regulamento"));
            }
        }

        [Fact]
        public void DeParaRepetidoNaMesmaRotinaDeMensagensERecusado()
        {
            // First mapping of tag {NomeCliente} for routine 5.
            using (var db = Abrir())
                new GravarDePara(db).Gravar(new MV_RotinasAutomaticasEnvioMensagensDePara { CodRotinasAutomaticasEnvioMensagens = 5, ValorTag = "{NomeCliente}", NomeComponenteTemplate = "cliente", CodTemplatesComponentes = 1 });

            using (var db = Abrir())
            {
                // Same routine and tag with a different component and template still counts as a
                // repeat, so the rule keys on routine and tag; the count shows no second row was
                // written.
                Assert.Throws<RegraDeNegocioException>(() => new GravarDePara(db).Gravar(new MV_RotinasAutomaticasEnvioMensagensDePara { CodRotinasAutomaticasEnvioMensagens = 5, ValorTag = "{NomeCliente}", NomeComponenteTemplate = "nome", CodTemplatesComponentes = 2 }));
                Assert.Equal(1, db.TAB_RotinasAutomaticasEnvioMensagensDePara.Count(d => d.CodRotinasAutomaticasEnvioMensagens == 5));
            }
        }

        [Fact]
        public void FiltrosDaRotinaDeRelatoriosSoSaoTrocadosQuandoARotinaEGravada()
        {
            // Only Cod is set on the routine; routine 3's filter 1 holds "01/2024" and the new
            // list carries "02/2024" for it.
            var rotina = new TAB_RotinasAutomaticasEnvioRelatorios { Cod = 3 };
            var filtros = new List<MV_FiltrosParametrosPersonalizados> { new MV_FiltrosParametrosPersonalizados { CodFiltrosParametrosPersonalizados = 1, Valor = "02/2024" } };
            // Raw SQL seeds the old value, so the writer has an existing row to replace.
            using (var db = Abrir())
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros (CodRotinasAutomaticasEnvioRelatorios, CodFiltrosParametrosPersonalizados, Valor) VALUES (3, 1, '01/2024')");

            // The routine's writer hands the filters over unsaved: a save that never comes leaves the old ones
            using (var db = Abrir())
                new GravarEnvioRelatoriosFiltrosParametros(db).Gravar(filtros, rotina, false);
            // Read in a new context: the old value remains because the call with false wrote
            // nothing to the table.
            using (var db = Abrir())
                Assert.Equal("01/2024", db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros.Single(f => f.CodRotinasAutomaticasEnvioRelatorios == 3).Valor);

            // Without the third argument the replacement reaches the table, as the next read
            // confirms.
            using (var db = Abrir())
                new GravarEnvioRelatoriosFiltrosParametros(db).Gravar(filtros, rotina);
            using (var db = Abrir())
                Assert.Equal("02/2024", db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros.Single(f => f.CodRotinasAutomaticasEnvioRelatorios == 3).Valor);
        }

        [Fact]
        public void SmsSaiPeloProvedorComNumeroEAutenticacao()
        {
            var porta = PortaLivre();
            // Local HTTP server that plays the SMS service for a single request.
            var ouvinte = new HttpListener();
            ouvinte.Prefixes.Add($"http://127.0.0.1:{porta}/");
            ouvinte.Start();
            try
            {
                string caminho = null, corpo = null, autorizacao = null;
                // Serves exactly one request on a pool thread: it records the path, the
                // Authorization header and the UTF-8 body in the captured locals, then answers
                // with JSON and closes the response so the provider's call can complete.
                var atendimento = Task.Run(() =>
                {
                    var contexto = ouvinte.GetContext();
                    caminho = contexto.Request.Url.AbsolutePath;
                    autorizacao = contexto.Request.Headers["Authorization"];
                    using (var leitor = new StreamReader(contexto.Request.InputStream, Encoding.UTF8))
                        corpo = leitor.ReadToEnd();
                    // A reply with statusCode "00" and description "Ok", which is what the
                    // provider is given to read as its answer.
                    var resposta = Encoding.UTF8.GetBytes("{\"sendSmsResponse\":{\"statusCode\":\"00\",\"statusDescription\":\"Ok\"}}");
                    contexto.Response.ContentType = "application/json";
                    contexto.Response.OutputStream.Write(resposta, 0, resposta.Length);
                    contexto.Response.Close();
                });

                var configuracao = new ConfiguracoesEnvioMensagem
                {
                    ConfigSMS = new Configuracao { BaseURL = $"http://127.0.0.1:{porta}", Usuario = "erp", Senha = "segredo" }
                };
                // The phone is given in display form "(11) 98765-4321"; the body must carry
                // 5511987654321, so the provider strips the punctuation and puts 55 in front.
                new ProvedorZenvia(configuracao).EnviarMensagem(new ParametrosEnvioMensagem { TelefoneDestinatario = "(11) 98765-4321", ConteudoMensagem = "Seu pedido foi faturado" });

                // Waits at most 30 seconds for the handler, so the captured values are written
                // before they are read; false means no request arrived.
                Assert.True(atendimento.Wait(TimeSpan.FromSeconds(30)));
                Assert.Equal("/send-sms", caminho);
                // HTTP Basic authentication: "Basic " followed by the Base64 of Usuario and Senha
                // joined by a colon.
                Assert.Equal("Basic " + Convert.ToBase64String(Encoding.ASCII.GetBytes("erp:segredo")), autorizacao);
                Assert.Contains("5511987654321", corpo);
                Assert.Contains("Seu pedido foi faturado", corpo);
            }
            finally
            {
                // Closing in finally frees the port even when an assert fails, and stops a handler
                // still waiting in GetContext.
                ouvinte.Close();
            }
        }

        /// <summary>
        /// Binding port 0 lets the operating system pick a free port, which is read from the
        /// endpoint; the listener is stopped at once so that HttpListener can bind it.
        /// </summary>
        private static int PortaLivre()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            var porta = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return porta;
        }
    }
}
