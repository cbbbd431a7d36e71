// Members of frota_TAB_Rotas_Pontos that the route stop rules (RegrasDeNegocio/Frota/Rotas/Pontos)
// read and write; the map leaves the columns to EF's conventions.
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Evvavex.Util;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    public partial class frota_TAB_Rotas_Pontos : EntidadeRN
    {
        public int? CodCidades { get; set; }
        public int? Sequencia { get; set; }

        private string _descricaoCidade;

        /// <summary>
        /// descricaoCidade names the stop's city in the messages.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, string descricaoCidade)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            _descricaoCidade = descricaoCidade;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            if (CodRotas <= 0) _inconformidades.Add(new RegraInvalida("Rota não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<frota_TAB_Rotas_Pontos>(x => x.CodRotas)));
            if ((CodCidades ?? 0) <= 0) _inconformidades.Add(new RegraInvalida("Cidade não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<frota_TAB_Rotas_Pontos>(x => x.CodCidades)));

            if (_db.frota_TAB_Rotas_Pontos.AsNoTracking().Any(x => x.Cod != Cod && x.CodRotas == CodRotas && x.CodCidades == CodCidades))
                _inconformidades.Add(new RegraInvalida("A cidade " + _descricaoCidade + " já é um ponto desta rota.", ReflectionHelper.RecuperaNomeDaPropriedade<frota_TAB_Rotas_Pontos>(x => x.CodCidades)));
        }

        protected override void ValidarAoExcluir()
        {
            // The map keeps the stop's customer rows without cascade: they go first.
            if (_db.frota_TAB_Rotas_PontosClientes.AsNoTracking().Any(x => x.CodRotasPontos == Cod))
                _inconformidades.Add(new RegraInvalida("O ponto " + _descricaoCidade + " possui clientes vinculados, exclua-os antes.", ReflectionHelper.RecuperaNomeDaPropriedade<frota_TAB_Rotas_Pontos>(x => x.Cod)));
        }
    }
}
