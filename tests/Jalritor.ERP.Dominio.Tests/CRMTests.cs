using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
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
}
