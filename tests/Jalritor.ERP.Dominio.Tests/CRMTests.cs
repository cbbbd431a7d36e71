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
            var executada = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasExecutadas, HorasUtilizadasInt = 90 };
            var estornada = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasExecutadas, HorasUtilizadasInt = -15 };
            var semContabilizar = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.NaoContabilizar, HorasUtilizadasInt = 90 };

            Assert.Equal(90m, executada.HorasCobradasInt);
            Assert.Equal(0m, estornada.HorasCobradasInt);
            Assert.Equal(0m, semContabilizar.HorasCobradasInt);
        }

        [Fact]
        public void HorasOrcadasViramMinutosDoOrcamento()
        {
            var orcada = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasOrcadas, HorasOrcadas = "2", HorasUtilizadasInt = 500 };
            var semOrcamento = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasOrcadas, HorasUtilizadasInt = 500 };

            Assert.Equal(120m, orcada.HorasCobradasInt);
            Assert.Equal(0m, semOrcamento.HorasCobradasInt);
        }

        [Fact]
        public void UmaHoraEMeiaHoraOrcadasViramSessentaETrintaMinutos()
        {
            var umaHora = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasOrcadas, HorasOrcadas = 1.00m.ToString() };
            var meiaHora = new Atividades { TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.HorasOrcadas, HorasOrcadas = 0.50m.ToString() };

            Assert.Equal(60m, umaHora.HorasCobradasInt);
            Assert.Equal(30m, meiaHora.HorasCobradasInt);
        }
    }

    /// <summary>
    /// An activity's text history on the context over the SQL Server stand-in: the first entry of
    /// an activity is written, and a save that changes nothing adds no row.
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
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
                TabelasDoModelo.Criar(db, typeof(Repositorio.ModelCRM.crm_TAB_AtividadesHistorico));
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void PrimeiroHistoricoDaAtividadeGravadoESemAlteracaoNaoDuplica()
        {
            var historico = new RegrasDeNegocio.CRM.Atividades.Entidades.AtividadesHistorico { CodAtividades = 70, CodUsuarios = 1, Descricao = "Visitar a lavoura de soja." };
            using (var db = Abrir())
                Assert.NotNull(new RegrasDeNegocio.CRM.Atividades.GravarAtividadesHistorico(db).Gravar(historico));

            using (var db = Abrir())
            {
                Assert.Null(new RegrasDeNegocio.CRM.Atividades.GravarAtividadesHistorico(db).Gravar(historico, false));
                db.SaveChanges();
                Assert.Equal(1, db.crm_TAB_AtividadesHistorico.Count(h => h.CodAtividades == 70));
            }
        }
    }
}
