/*
 * Checks that PlanoAtivo leaves both the API and APIMobile modules inactive when the contracted
 * plan is null, empty or text it can't read.
 */
using AtualizacaoDataBase.Enumerados;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    public class PlanoContratadoTests
    {
        [Theory]
        [InlineData(null)]
        [InlineData("")]
        [InlineData("12#a#b#2,3")]
        public void PlanoQueNaoSeLeNaoLiberaModulo(string planoContratado)
        {
            // An in-memory row only; no database is opened.
            var configuracao = new TAB_ConfiguradorGeral { PlanoContratado = planoContratado };

            Assert.False(configuracao.PlanoAtivo(ModuloMenuEnum.ModuloMenu.API));
            Assert.False(configuracao.PlanoAtivo(ModuloMenuEnum.ModuloMenu.APIMobile));
        }
    }
}
