/*
 * Checks that the e-commerce, vacation and e-signature rule classes write and read the right rows
 * through DataBaseEntities on the SqlServerStub fixture's server. The constructor first opens and
 * disposes a ContextoSemServidor context so that its EF configuration is in place. It then creates
 * the ERP database and each table it needs with plain SQL, only when missing. Each test step opens
 * its own context, so a later step reads what reached the database and not entities still tracked
 * by an earlier context. Each test uses its own store, employee or key values and filters by them,
 * so rows left by other tests stay out of its assertions.
 */
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.DePara.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusAtualizacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusAtualizacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.UsuariosTeste;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.UsuariosTeste.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Solicitacoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Solicitacoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.PlugSign;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// E-commerce set-up rules, employee vacation schedules and e-signature requests on the context
    /// over the SQL Server stand-in: a store's test users, the map of order statuses, an employee's
    /// schedule, and a signature request whose status PlugSign later changes.
    /// </summary>
    public class ECommerceTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// One fixture instance is shared by every test in the class, so all tests talk to the same
        /// server and the same ERP database.
        /// </summary>
        private readonly SqlServerStub _servidor;

        public ECommerceTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            // Touching ContextoSemServidor runs its static constructor, which calls
            // DbConfiguration.SetConfiguration. That call has to happen before the process uses
            // its first context, so it must come before any Abrir below.
            ContextoSemServidor.Abrir().Dispose();
            // The connection string without a catalog reaches the server itself, since ERP may not
            // exist yet and CREATE DATABASE has to run outside it.
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            // xUnit builds a new instance of the class for every test, so this block runs once per
            // test; the IF OBJECT_ID guards turn every run after the first into a no-op.
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_ECommerceUsuariosTeste') IS NULL CREATE TABLE TAB_ECommerceUsuariosTeste (Cod int IDENTITY(1,1) PRIMARY KEY, CodECommerce int NOT NULL, Usuario varchar(100) NULL, Senha varchar(100) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_EcommerceStatusAtualizacao') IS NULL CREATE TABLE TAB_EcommerceStatusAtualizacao (Cod int IDENTITY(1,1) PRIMARY KEY, CodEcommerce int NOT NULL, CodStatusERP int NOT NULL, CodStatusEcommerce int NOT NULL, StatusEcommerce varchar(100) NULL, TipoAtualizacaoDocumento tinyint NOT NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_AssinaturasEletronicasDocumentosSolicitacoes') IS NULL CREATE TABLE TAB_AssinaturasEletronicasDocumentosSolicitacoes (Cod int IDENTITY(1,1) PRIMARY KEY, IdSolicitacaoAssinatura int NOT NULL, ChaveSolicitacaoAssinatura varchar(100) NULL, ChaveDocumento varchar(100) NULL, Destinatarios varchar(500) NULL, Status int NOT NULL, DataVencimento datetime NULL, DataEnvio datetime NULL, DataUltimaAlteracao datetime NULL, NumSolicitacao varchar(50) NULL, Situacao varchar(50) NULL, XML varchar(max) NULL, CodAssinaturasEletronicasDocumentos int NULL, TipoDocumentoOrigem int NULL, CodAssinaturasEletronicasDePara int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Auditoria') IS NULL CREATE TABLE TAB_Auditoria (Cod int IDENTITY(1,1) PRIMARY KEY, Acao varchar(15) NULL, Texto varchar(2000) NULL, Objeto varchar(100) NULL, Chave varchar(30) NULL, Pagina varchar(100) NULL, CodUsuarios int NOT NULL, CodigoUsuarioPortal int NULL, Data datetime NOT NULL, IP varchar(20) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_AgendamentoFeriasFuncionarios') IS NULL CREATE TABLE TAB_AgendamentoFeriasFuncionarios (Cod int IDENTITY(1,1) PRIMARY KEY, CodFuncionarios int NOT NULL, DataInicioAgendamentoFerias datetime NOT NULL, DataFinalAgendamentoFerias datetime NOT NULL)");
            }
        }

        /// <summary>
        /// Unlike ContextoSemServidor.Abrir, this context really connects, to the ERP catalog on
        /// the fixture's server.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void UsuarioDeTesteFicaSoNaSuaLojaEAteSerExcluido()
        {
            int cod;
            using (var db = Abrir())
            {
                // The store 41 user is the one under test; its Cod comes back from Gravar and is
                // used for the delete later on.
                cod = new GravarUsuariosTeste(db).Gravar(new MV_UsuariosTeste { CodECommerce = 41, Usuario = "comprador", Senha = "s3nh4" }, true).Cod;
                // The store 42 user is a neighbour that the store 41 query must not return and the
                // delete must not touch.
                new GravarUsuariosTeste(db).Gravar(new MV_UsuariosTeste { CodECommerce = 42, Usuario = "outra", Senha = "x" }, true);
            }

            using (var db = Abrir())
            {
                // CarregarDados filters by store code, so only the single store 41 user comes
                // back, with its name and password as they were written.
                var daLoja = new ConsultarUsuariosTeste(db).CarregarDados(41).ToList();
                Assert.Single(daLoja);
                Assert.Equal("comprador", daLoja[0].Usuario);
                Assert.Equal("s3nh4", daLoja[0].Senha);

                new ExcluirUsuariosTeste(db).Excluir(cod);
            }

            using (var db = Abrir())
            {
                // After the delete, store 41 has no users left while store 42 still has its one.
                Assert.Empty(new ConsultarUsuariosTeste(db).CarregarDados(41));
                Assert.Single(new ConsultarUsuariosTeste(db).CarregarDados(42));
                // Deleting a code that no longer exists is reported as a business rule error
                // rather than passing silently.
                Assert.Throws<RegraDeNegocioException>(() => new ExcluirUsuariosTeste(db).Excluir(cod));
            }
        }

        [Fact]
        public void StatusDaLojaComCodigoAlteraALinhaExistente()
        {
            int cod;
            using (var db = Abrir())
                cod = new GravarStatusAtualizacao(db).Gravar(new MV_EcommerceStatusAtualizacao { CodEcommerce = 51, CodStatusERP = 2, CodStatusEcommerce = 7, StatusEcommerce = "pago" }, true).Cod;

            using (var db = Abrir())
                new GravarStatusAtualizacao(db).Gravar(new MV_EcommerceStatusAtualizacao { Cod = cod, CodEcommerce = 51, CodStatusERP = 3, CodStatusEcommerce = 8, StatusEcommerce = "enviado" }, true);

            using (var db = Abrir())
            {
                var linhas = db.TAB_EcommerceStatusAtualizacao.Where(s => s.CodEcommerce == 51).ToList();
                Assert.Single(linhas);
                Assert.Equal(3, linhas[0].CodStatusERP);
                Assert.Equal("enviado", linhas[0].StatusEcommerce);

                // A Cod that matches no row is rejected instead of being inserted as a new row.
                Assert.Throws<RegraDeNegocioException>(() => new GravarStatusAtualizacao(db).Gravar(new MV_EcommerceStatusAtualizacao { Cod = cod + 100, CodEcommerce = 51 }, true));
            }
        }

        [Fact]
        public void FeriasAgendadasSaoListadasSoDoFuncionario()
        {
            using (var db = Abrir())
            {
                // Employees 61 and 62 each get one schedule; the query for 61 must leave out 62's.
                new GravarAgendamentoFeriasFuncionarios(db).Gravar(new MV_AgendamentoFeriasFuncionarios { CodFuncionarios = 61, DataInicioAgendamentoFerias = new System.DateTime(2025, 1, 6), DataFinalAgendamentoFerias = new System.DateTime(2025, 1, 20) }, true);
                new GravarAgendamentoFeriasFuncionarios(db).Gravar(new MV_AgendamentoFeriasFuncionarios { CodFuncionarios = 62, DataInicioAgendamentoFerias = new System.DateTime(2025, 2, 3), DataFinalAgendamentoFerias = new System.DateTime(2025, 2, 17) }, true);
            }

            using (var db = Abrir())
            {
                var agendamentos = new ConsultarAgendamentoFerias(db).CarregarDados(61).ToList();
                Assert.Single(agendamentos);
                // The end date is compared to show the right row came back with its dates intact.
                Assert.Equal(new System.DateTime(2025, 1, 20), agendamentos[0].DataFinalAgendamentoFerias);
            }
        }

        [Fact]
        public void SolicitacaoDeAssinaturaMudaSoDeStatusNaEdicao()
        {
            using (var db = Abrir())
                new GravarSolicitacao(db).Gravar(new MV_Solicitacao { IdSolicitacaoAssinatura = 901, ChaveSolicitacaoAssinatura = "sol-901", ChaveDocumento = "doc-77", Destinatarios = "cliente@exemplo.com", Status = StatusAssinatura.Enviado, DataEnvio = "2025-03-01 10:00:00", DataUltimaAlteracao = "2025-03-01 10:00:00" }, TipoDeValidacao.Incluir);

            using (var db = Abrir())
                new GravarSolicitacao(db).Gravar(new MV_Solicitacao { ChaveSolicitacaoAssinatura = "sol-901", Status = StatusAssinatura.Signed, Destinatarios = "outro@exemplo.com" }, TipoDeValidacao.Edicao);

            using (var db = Abrir())
            {
                var solicitacao = db.TAB_AssinaturasEletronicasDocumentosSolicitacoes.Single(s => s.ChaveSolicitacaoAssinatura == "sol-901");
                // The status saved from the Signed value must read back as Assinado, while the
                // recipients and document key keep the values from the insert.
                Assert.Equal(StatusAssinatura.Assinado, solicitacao.Status);
                Assert.Equal("cliente@exemplo.com", solicitacao.Destinatarios);
                Assert.Equal("doc-77", solicitacao.ChaveDocumento);

                // An edit whose key matches no stored request is a rule error; no new row is
                // created.
                Assert.Throws<RegraDeNegocioException>(() => new GravarSolicitacao(db).Gravar(new MV_Solicitacao { ChaveSolicitacaoAssinatura = "sol-000", Status = StatusAssinatura.Signed }, TipoDeValidacao.Edicao));
            }
        }

        [Fact]
        public void DeParaDaAssinaturaIgualComparaComoIgualEODiferenteNosDoisSentidos()
        {
            var nome = new MV_AssinaturaEletronicaDePara { ValorTag = "{NomeCliente}", NomeComponenteTemplate = "nome" };
            var cpf = new MV_AssinaturaEletronicaDePara { ValorTag = "{CPF}", NomeComponenteTemplate = "documento" };

            // Two entries with the same tag and template component compare as 0.
            Assert.Equal(0, nome.CompareTo(new MV_AssinaturaEletronicaDePara { ValorTag = "{NomeCliente}", NomeComponenteTemplate = "nome" }));
            Assert.NotEqual(0, nome.CompareTo(cpf));
            // Swapping the operands must flip the sign of the result, e.g. if nome.CompareTo(cpf)
            // is -1 then cpf.CompareTo(nome) must be 1.
            Assert.Equal(-System.Math.Sign(nome.CompareTo(cpf)), System.Math.Sign(cpf.CompareTo(nome)));
        }
    }
}
