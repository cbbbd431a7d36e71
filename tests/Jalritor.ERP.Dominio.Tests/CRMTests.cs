/*
 * Checks how Atividades.HorasCobradasInt turns an activity's counting mode and hours into billed
 * minutes, then uses the ERP database on the SqlServerStub fixture's server to test how activity
 * history is saved and how activity links load. xUnit builds a new class instance for each test,
 * so the history class's constructor runs before every test against a database that earlier tests
 * may already have written to.
 */
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// A project's hours billed per activity, by the way its hours are counted: executed minutes
    /// (never below zero), the budgeted hours, or nothing.
    /// </summary>
    public class CRMTests
    {
        [Fact]
        public void HorasExecutadasContamOUsadoENaoContabilizarNada()
        {
            // Executed minutes pass through unchanged, so 90 gives 90. A negative count such as
            // -15 is billed as 0 and does not lower the total.
            var executada = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasExecutadas, HorasUtilizadasInt = 90 };
            var estornada = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasExecutadas, HorasUtilizadasInt = -15 };
            // NaoContabilizar bills 0 even with 90 minutes used.
            var semContabilizar = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.NaoContabilizar, HorasUtilizadasInt = 90 };

            Assert.Equal(90m, executada.HorasCobradasInt);
            Assert.Equal(0m, estornada.HorasCobradasInt);
            Assert.Equal(0m, semContabilizar.HorasCobradasInt);
        }

        [Fact]
        public void HorasOrcadasViramMinutosDoOrcamento()
        {
            // The budget is a string in hours: "2" gives 2 × 60 = 120 minutes, and the 500 used
            // minutes play no part under HorasOrcadas. With the budget left unset the result is 0.
            var orcada = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasOrcadas, HorasOrcadas = "2", HorasUtilizadasInt = 500 };
            var semOrcamento = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasOrcadas, HorasUtilizadasInt = 500 };

            Assert.Equal(120m, orcada.HorasCobradasInt);
            Assert.Equal(0m, semOrcamento.HorasCobradasInt);
        }

        [Fact]
        public void UmaHoraEMeiaHoraOrcadasViramSessentaETrintaMinutos()
        {
            // decimal.ToString follows the current culture, so each budget is written with that
            // culture's decimal separator. 1.00 hour gives 60 minutes and 0.50 gives 0.50 × 60 =
            // 30.
            var umaHora = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasOrcadas, HorasOrcadas = 1.00m.ToString() };
            var meiaHora = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasOrcadas, HorasOrcadas = 0.50m.ToString() };

            Assert.Equal(60m, umaHora.HorasCobradasInt);
            Assert.Equal(30m, meiaHora.HorasCobradasInt);
        }
    }

    /// <summary>
    /// An activity's text history on the context over the SQL Server stand-in: the first entry of
    /// an activity is written, and a save that changes nothing adds no row; an activity's links,
    /// from it and to it.
    /// </summary>
    public class AtividadesHistoricoTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public AtividadesHistoricoTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // The connection string without a database name reaches master. The CREATE
                // DATABASE is guarded so it does not fail when the constructor runs again for the
                // next test.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelCRM.crm_TAB_AtividadesHistorico));
        }

        /// <summary>
        /// Each call opens a new context, so a read in a later block goes to the server instead of
        /// to entities an earlier context tracked.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void PrimeiroHistoricoDaAtividadeGravadoESemAlteracaoNaoDuplica()
        {
            var historico = new RegrasDeNegocio.CRM.Atividades.Entidades.AtividadesHistorico { CodAtividades = 70, CodUsuarios = 1, Descricao = "Visitar a lavoura de soja." };
            using (var db = Abrir())
                Assert.NotNull(new RegrasDeNegocio.CRM.Atividades.GravarAtividadesHistorico(db).Gravar(historico));

            using (var db = Abrir())
            {
                // Saving the same text again with false as the second argument returns null. The
                // count after SaveChanges stays at 1, so the activity has one history row, not
                // two.
                Assert.Null(new RegrasDeNegocio.CRM.Atividades.GravarAtividadesHistorico(db).Gravar(historico, false));
                db.SaveChanges();
                Assert.Equal(1, db.crm_TAB_AtividadesHistorico.Count(h => h.CodAtividades == 70));
            }
        }

        [Fact]
        public void AtividadeCarregaOsVinculosQueSaemDelaEOsQueChegamNela()
        {
            using (var db = Abrir())
            {
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelCRM.crm_TAB_Atividades));
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelCRM.crm_TAB_AtividadesVinculos));
                // Cod is an identity column, so the explicit codes 81 and 82 need IDENTITY_INSERT
                // switched on for this insert and off again afterwards.
                db.Database.ExecuteSqlCommand("SET IDENTITY_INSERT [crm].[TAB_Atividades] ON; INSERT INTO [crm].[TAB_Atividades] (Cod, CodAtividadesGrupos) VALUES (81, 1), (82, 1); SET IDENTITY_INSERT [crm].[TAB_Atividades] OFF");
                db.crm_TAB_AtividadesVinculos.Add(new Repositorio.ModelCRM.crm_TAB_AtividadesVinculos { CodAtividadesAntecessor = 81, CodAtividadesSucessor = 82 });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                // Read on a fresh context through navigation properties, without Include. Activity
                // 81's crm_TAB_AtividadesVinculos holds the link leaving it, 82's holds none, and
                // 82 reaches 81 through crm_TAB_AtividadesVinculos_Sucessor.
                Assert.Equal(new[] { 82 }, db.crm_TAB_Atividades.Find(81).crm_TAB_AtividadesVinculos.Select(v => v.CodAtividadesSucessor));
                Assert.Empty(db.crm_TAB_Atividades.Find(82).crm_TAB_AtividadesVinculos);
                Assert.Equal(81, db.crm_TAB_Atividades.Find(82).crm_TAB_AtividadesVinculos_Sucessor.Single().crm_TAB_Atividades.Cod);
            }
        }
    }
}
