using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    /// <summary>
    /// Inserts the goal values of a goal repository.
    /// </summary>
    public class GravarRepositorioMetasValores
    {
        private DataBaseEntities db;

        public GravarRepositorioMetasValores(DataBaseEntities db = null)
        {
            if (db != null) this.db = db; else this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Adds one goal value. A grouping code of 0 (a column the repository has no grouping for)
        /// is stored as none. With persistirEntidade false the caller saves, so a whole import
        /// goes in one SaveChanges.
        /// </summary>
        public TAB_IndicadoresNewRepositorioMetasValores Gravar(MV_RepositorioMetasValores mv, bool persistirEntidade = true)
        {
            var valor = new TAB_IndicadoresNewRepositorioMetasValores
            {
                CodIndicadoresNewRepositorioMetas = mv.CodIndicadoresNewRepositorioMetas,
                CodIndicadoresNewRepositorioMetasAgrupamentos = mv.CodIndicadoresNewRepositorioMetasAgrupamentos > 0 ? mv.CodIndicadoresNewRepositorioMetasAgrupamentos : null,
                CodAgrupamentosValores = mv.CodAgrupamentosValores,
                CodAgrupamento = mv.CodAgrupamento,
                DescricaoAgrupamento = mv.DescricaoAgrupamento,
                ValorMeta = mv.ValorMeta,
                DataInicial = mv.DataInicial,
                DataFinal = mv.DataFinal
            };
            db.TAB_IndicadoresNewRepositorioMetasValores.Add(valor);

            if (persistirEntidade)
                db.SaveChanges();

            return valor;
        }
    }
}
