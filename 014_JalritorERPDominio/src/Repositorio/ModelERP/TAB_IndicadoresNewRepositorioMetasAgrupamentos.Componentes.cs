// Members and rules of TAB_IndicadoresNewRepositorioMetasAgrupamentos (a grouping of a goal
// repository) that RegrasDeNegocio/Indicadores/RepositorioMetasAgrupamentos writes and reads; the map
// leaves FonteDados to EF's conventions (a column of the same name).
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_IndicadoresNewRepositorioMetasAgrupamentos : EntidadeRN, IEntidade
    {
        /// <summary>
        /// The data source whose grouping enum reads TipoAgrupamento.
        /// </summary>
        public FonteDados FonteDados { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            base.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            if (CodIndicadoresNewRepositorioMetas == 0)
                _inconformidades.Add(new RegraInvalida("Repositório de metas não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_IndicadoresNewRepositorioMetasAgrupamentos>(x => x.CodIndicadoresNewRepositorioMetas)));
            // One grouping of a kind per repository: the goal values are looked up by it.
            else if (_db.TAB_IndicadoresNewRepositorioMetasAgrupamentos.Any(x => x.CodIndicadoresNewRepositorioMetas == CodIndicadoresNewRepositorioMetas && x.TipoAgrupamento == TipoAgrupamento))
                _inconformidades.Add(new RegraInvalida("Agrupamento já informado para o repositório de metas.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_IndicadoresNewRepositorioMetasAgrupamentos>(x => x.TipoAgrupamento)));
        }
    }
}
