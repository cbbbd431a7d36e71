/*
 * Integration tests that run the ERP domain's task, customer occurrence, pre-sale, CRM activity
 * and PAF evidence rules against a real SQL Server database reached through the SqlServerStub
 * fixture. The constructor makes sure the ERP database, the crm and paf schemas and the needed
 * tables exist, taking each table's CREATE statement from the script Entity Framework generates
 * for the whole model. Each test opens separate DataBaseEntities contexts to arrange, act and
 * assert, so the checks read what reached the database rather than entities tracked in memory.
 * Rows are found by identity values read back after SaveChanges, or by fixed customer codes
 * inserted only when absent, because the database and its data outlive a single test.
 */
using System;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PAF.Evidencias;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.Tarefas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.Tarefas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Tasks and the automatic routines' customer occurrences on the context over the SQL Server
    /// stand-in: a task saved, rescheduled (the old one closed, a new one for the new date) and
    /// deleted, a task without its user refused, an occurrence recorded for a customer, and a pre-sale
    /// cancelled by the automatic routine with its note while a finalised one is refused, and an Azure
    /// DevOps interaction moving an open activity (a finished one stays), and the PAF evidence check
    /// finding a record changed and then deleted outside the program.
    /// </summary>
    public class TarefasRotinasTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Shared by all tests of the class; its no-argument ConnectionString() serves the
        /// server-level connection that creates the database, and ConnectionString("ERP") serves
        /// the contexts.
        /// </summary>
        private readonly SqlServerStub _servidor;

        /// <summary>
        /// xUnit builds a new instance for every test, so this setup runs once per test; every step
        /// is guarded by an existence check so repeated runs leave the schema as it is.
        /// </summary>
        public TarefasRotinasTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // Runs on a connection opened without the ERP database name, because that database
                // may not exist yet; later connections name it through Abrir.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // CREATE SCHEMA must be the only statement in its batch, so it is wrapped in EXEC
                // to sit behind the IF NOT EXISTS guard.
                db.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT 1 FROM sys.schemas WHERE name = 'crm') EXEC('CREATE SCHEMA crm')");
                db.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT 1 FROM sys.schemas WHERE name = 'paf') EXEC('CREATE SCHEMA paf')");
                // Only these tables are created, taken from the full model script; a test that
                // touches another table would fail on the missing object.
                CriarTabelas(db, "TAB_Tarefas", "TAB_TarefasTempos", "TAB_TarefasAzureDevops", "TAB_TarefasTipos", "TAB_Clientes", "TAB_ClientesOcorrencias", "TAB_PreVenda", "TAB_PreVendaInteracoes", "crm.TAB_Atividades", "crm.TAB_AtividadesLog", "paf.TAB_Evidencia", "paf.TAB_EvidenciaAtributos");
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Creates each listed table from the generated model script unless a table of that name
        /// already exists.
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            // Generates DDL for every entity in the model; only the matching CREATE TABLE
            // fragments are executed, never the script as a whole.
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                // "crm.TAB_X" names a table of another schema than dbo.
                string[] partes = tabela.Contains(".") ? tabela.Split('.') : new[] { "dbo", tabela };
                // For "crm.TAB_Atividades" the parts are crm and TAB_Atividades and the pattern
                // matches "create table [crm].[TAB_Atividades] (" up to the first ");" that
                // follows, thanks to the lazy [\s\S]*?.
                var criar = Regex.Match(script, @"create table \[" + partes[0] + @"\]\.\[" + partes[1] + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                // Passing the table name as the message makes a failure show which table the model
                // script lacks.
                Assert.True(criar.Success, tabela);
                // The trailing semicolon is trimmed so the CREATE becomes the single statement
                // controlled by the IF OBJECT_ID guard.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        /// <summary>
        /// Inserts a fresh task type on every call and returns the identity SaveChanges assigned,
        /// giving each test a type no other test's rows share.
        /// </summary>
        private int NovoTipo(DataBaseEntities db)
        {
            var tipo = new TAB_TarefasTipos { PermiteConfirmarTarefa = true };
            db.Set<TAB_TarefasTipos>().Add(tipo);
            db.SaveChanges();
            return tipo.Cod;
        }

        [Fact]
        public void TarefaReagendadaFechaAAntigaECriaOutraNaNovaData()
        {
            int cod, codTipo;
            var novaData = new DateTime(2026, 3, 10, 9, 0, 0);
            using (var db = Abrir())
            {
                codTipo = NovoTipo(db);
                // The saved task's Cod comes from the entity Gravar returns; the context is then
                // disposed so the rescheduling below starts from a new one.
                cod = new GravarTarefas(db).Gravar(new Tarefa { CodTarefasTipos = codTipo, CodAtividadesGrupos = 1, CodUsuarios = 7, CodUsuariosSolicitante = 8, Titulo = "Visita", Texto = "Levar proposta", Previsao = new DateTime(2026, 3, 1), DataFechamento = new DateTime(2026, 3, 1) }).Cod;
            }

            using (var db = Abrir())
            {
                // The session user's Cod 5 is what the closed task must record as the user who
                // rescheduled it.
                db.SessionUser = new SessionUser { Cod = 5, CodEmpresa = 1 };
                new GravarTarefas(db).ReagendarTarefa(cod, novaData, "cliente pediu outra data", "");
            }

            using (var db = Abrir())
            {
                // Read in a third context, so these values come from the database after
                // ReagendarTarefa.
                var antiga = db.TAB_Tarefas.Single(t => t.Cod == cod);
                Assert.True(antiga.Concluida);
                Assert.Equal(TAB_Tarefas.StatusTarefa.Reagendada, antiga.CodStatusTarefa);
                Assert.Equal(5, antiga.CodUsuarioConfirmacaoCancelamentoReagendamento);
                Assert.Equal("cliente pediu outra data", antiga.Observacao);

                // The new task is located by the test's own task type and by not being the
                // original, which only works because NovoTipo gave this test a type of its own.
                var nova = db.TAB_Tarefas.Single(t => t.CodTarefasTipos == codTipo && t.Cod != cod);
                Assert.Equal(novaData, nova.Previsao);
                Assert.Equal("Visita", nova.Titulo);
                Assert.Equal(7, nova.CodUsuarios);
                Assert.False(nova.Concluida);

                // Deleting through ExcluirTarefas and then querying the same context shows the row
                // no longer exists in the database.
                new ExcluirTarefas(db).Excluir(nova.Cod);
                Assert.False(db.TAB_Tarefas.Any(t => t.Cod == nova.Cod));
            }
        }

        [Fact]
        public void TarefaSemUsuarioResponsavelERecusada()
        {
            using (var db = Abrir())
            {
                int codTipo = NovoTipo(db);
                // The task has no CodUsuarios, and Gravar must refuse it with a message naming the
                // responsible user.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarTarefas(db).Gravar(new Tarefa { CodTarefasTipos = codTipo, CodAtividadesGrupos = 1, Previsao = new DateTime(2026, 3, 1), DataFechamento = new DateTime(2026, 3, 1) }));
                Assert.Contains("Usuário responsável", erro.Message);
            }
        }

        [Fact]
        public void OcorrenciaDoClienteGravadaComOTextoDaRotina()
        {
            using (var db = Abrir())
            {
                // IDENTITY_INSERT allows the fixed Cod 41; the IF NOT EXISTS keeps reruns from
                // inserting a duplicate key.
                db.Database.ExecuteSqlCommand("SET IDENTITY_INSERT TAB_Clientes ON; IF NOT EXISTS (SELECT 1 FROM TAB_Clientes WHERE Cod = 41) INSERT INTO TAB_Clientes (Cod, Descricao) VALUES (41, 'Cliente 41'); SET IDENTITY_INSERT TAB_Clientes OFF");
                new ClientesOcorrencias(db).Gravar(new MV_ClientesOcorrencias { CodClientes = 41, Data = new DateTime(2026, 3, 1, 8, 0, 0), TipoOcorrencia = TipoOcorrencia.Registro, Finalizado = true, Texto = "Aniversário_Mensagem para Aniversariantes", CodUsuariosCriador = 1 });
            }

            using (var db = Abrir())
            {
                // Earlier runs can leave occurrences for customer 41, so the newest by Cod is the
                // one this run wrote.
                var ocorrencia = db.TAB_ClientesOcorrencias.Where(o => o.CodClientes == 41).OrderByDescending(o => o.Cod).First();
                Assert.Equal(new DateTime(2026, 3, 1, 8, 0, 0), ocorrencia.Data);
                Assert.Equal("Aniversário_Mensagem para Aniversariantes", ocorrencia.Texto);
                // Customer 999999 is never inserted, so Gravar must reject an occurrence for a
                // customer that does not exist.
                Assert.Throws<RegraDeNegocioException>(() => new ClientesOcorrencias(db).Gravar(new MV_ClientesOcorrencias { CodClientes = 999999, Texto = "x" }));
            }
        }
        [Fact]
        public void PreVendaCanceladaComInteracaoEFinalizadaRecusada()
        {
            int aberta, finalizada;
            using (var db = Abrir())
            {
                // The two pre-sales differ only in Status, so the refusal below depends on that
                // value alone.
                var a = new TAB_PreVenda { Status = 2, Situacao = "N", CodMotivoCancelamento = 1 };
                var f = new TAB_PreVenda { Status = 1, Situacao = "N", CodMotivoCancelamento = 1 };
                db.TAB_PreVenda.Add(a);
                db.TAB_PreVenda.Add(f);
                db.SaveChanges();
                aberta = a.Cod;
                finalizada = f.Cod;
            }

            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 3, CodEmpresa = 1 };
                // Session user 3 must end up as the last user to change the pre-sale, and the
                // interaction text must be stored as the pre-sale's single interaction.
                new CancelarPreVenda(db).Cancelar(new MV_PreVenda { Cod = aberta, Situacao = "C", MotivoCancelamento = "Cancelado via rotinas automáticas", CodMotivoCancelamento = 4, TextoInteracaoPreVenda = "Cancelado via rotinas automáticas" }, true);
                // Same context and same session user; cancelling the other pre-sale must throw a
                // message containing "finalizada" and leave its Situacao at "N".
                var erro = Assert.Throws<RegraDeNegocioException>(() => new CancelarPreVenda(db).Cancelar(new MV_PreVenda { Cod = finalizada, Situacao = "C" }, true));
                Assert.Contains("finalizada", erro.Message);
            }

            using (var db = Abrir())
            {
                var preVenda = db.TAB_PreVenda.Single(p => p.Cod == aberta);
                Assert.Equal("C", preVenda.Situacao);
                Assert.Equal(4, preVenda.CodMotivoCancelamento);
                Assert.Equal(3, preVenda.CodUsuariosUltimaAlteracao);
                Assert.Equal("Cancelado via rotinas automáticas", db.TAB_PreVendaInteracoes.Single(i => i.CodPreVenda == aberta).Texto);
                Assert.Equal("N", db.TAB_PreVenda.Single(p => p.Cod == finalizada).Situacao);
            }
        }
        [Fact]
        public void InteracaoMudaStatusEResponsavelDaAtividadeAbertaERegistraNoLog()
        {
            int aberta, finalizada;
            using (var db = Abrir())
            {
                var a = new crm_TAB_Atividades { CodAtividadesGrupos = 1, Status = 10, CodUsuariosResponsavel = 2 };
                // Same group, status and responsible user as the open activity, so Finalizada
                // alone decides which one the interaction skips.
                var f = new crm_TAB_Atividades { CodAtividadesGrupos = 1, Status = 10, CodUsuariosResponsavel = 2, Finalizada = true };
                db.crm_TAB_Atividades.Add(a);
                db.crm_TAB_Atividades.Add(f);
                db.SaveChanges();
                aberta = a.Cod;
                finalizada = f.Cod;
            }

            // Both activities are sent in one call from the Azure DevOps integration origin; the
            // assertions show the finished one is skipped.
            using (var db = Abrir())
                new InteragirAtividades(db).Interagir(new Interagir { CodAtividades = new System.Collections.Generic.List<int> { aberta, finalizada }, CodAtividadesStatus = 144, CodUsuarioResponsavel = 9, CodUsuarios = 4, TextoInteracao = "Em análise" }, Origem.IntegracaoAzureDevops);

            using (var db = Abrir())
            {
                var atividade = db.crm_TAB_Atividades.Single(x => x.Cod == aberta);
                Assert.Equal(144, atividade.Status);
                Assert.Equal(9, atividade.CodUsuariosResponsavel);
                // Single also proves the open activity received exactly one log entry, written
                // with CodUsuarios 4 and the interaction text.
                var log = db.crm_TAB_AtividadesLog.Single(x => x.CodAtividades == aberta);
                Assert.Equal(4, log.CodUsuarios);
                Assert.Equal("Em análise", log.Texto);
                // The finished activity keeps status 10 and gets no log row.
                Assert.Equal(10, db.crm_TAB_Atividades.Single(x => x.Cod == finalizada).Status);
                Assert.False(db.crm_TAB_AtividadesLog.Any(x => x.CodAtividades == finalizada));
            }
        }
        [Fact]
        public void EvidenciaPafApontaRegistroAlteradoEExcluidoForaDoPrograma()
        {
            using (var db = Abrir())
            {
                // Clears earlier evidence so the exclusion check below sees only what this test
                // signs.
                db.Database.ExecuteSqlCommand("DELETE FROM paf.TAB_Evidencia; DELETE FROM paf.TAB_EvidenciaAtributos");
                db.Database.ExecuteSqlCommand("SET IDENTITY_INSERT TAB_Clientes ON; IF NOT EXISTS (SELECT 1 FROM TAB_Clientes WHERE Cod = 77) INSERT INTO TAB_Clientes (Cod, Descricao) VALUES (77, 'Cliente 77'); SET IDENTITY_INSERT TAB_Clientes OFF");
                // Registers Descricao of dbo.TAB_Clientes as the attribute watched for record type
                // E2.
                db.paf_TAB_EvidenciaAtributos.Add(new paf_TAB_EvidenciaAtributos { TipoRegistro = "E2", Schemas = "dbo", Tabela = "TAB_Clientes", Atributo = "Descricao" });
                db.SaveChanges();
                // Signs customer 77 in the evidence table, giving the checks a baseline to compare
                // against.
                new IndicarAlteracao(db).AssinarRegistroPaf(77, "TAB_Clientes", true);
            }

            using (var db = Abrir())
            {
                // Zero means the signed record still matches; the exclusion check finds nothing
                // missing either.
                Assert.Equal(0, new VerificarAlteracao(db).VerificarAlteracaoDeDados("E2", "TAB_Clientes", "77"));
                Assert.False(new VerificarExclusao(db).VerificarExclusaoDeDados());

                // Raw SQL changes the row without going through the context, so the evidence is
                // not re-signed and the check must now return 1.
                db.Database.ExecuteSqlCommand("UPDATE TAB_Clientes SET Descricao = 'Alterado por fora' WHERE Cod = 77");
                Assert.Equal(1, new VerificarAlteracao(db).VerificarAlteracaoDeDados("E2", "TAB_Clientes", "77"));

                // Removing the signed row makes VerificarExclusaoDeDados report a deleted record;
                // the next run inserts customer 77 again through its IF NOT EXISTS guard.
                db.Database.ExecuteSqlCommand("DELETE FROM TAB_Clientes WHERE Cod = 77");
                Assert.True(new VerificarExclusao(db).VerificarExclusaoDeDados());
            }
        }
    }
}
