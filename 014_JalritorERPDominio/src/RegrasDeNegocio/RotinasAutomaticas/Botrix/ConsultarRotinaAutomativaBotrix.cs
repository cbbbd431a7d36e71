/*
 * Builds read-only LINQ projections for listing screens: Botrix automatic-routine data sets, and
 * the expressions attached to one data set. Both methods return an IQueryable over the one
 * DataBaseEntities context held by the object. Nothing reaches the database until the caller
 * enumerates, so that context must still be alive at that point.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix
{
    public class ConsultarRotinaAutomativaBotrix
    {
        private DataBaseEntities db;

        /// <summary>
        /// When no context is passed, a new DataBaseEntities is created and kept for the object's
        /// lifetime; passing one lets several rule classes share a context.
        /// </summary>
        public ConsultarRotinaAutomativaBotrix(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Only the key "Descricao" is recognized as a sort column, and only it honors
        /// direcaoOrdem. Any other value, including the default empty string, sorts by Cod
        /// descending, so ordem "DataIntegracao" with Ascending still yields the highest Cod first.
        /// </summary>
        public IQueryable<MV_ConsultaRotinasAutomaticasBotrixConjuntoDados> CarregarDadosConjuntoDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var retorno = db
                .TAB_RotinasAutomaticasBotrixConjuntoDados
                .Select(caf => new MV_ConsultaRotinasAutomaticasBotrixConjuntoDados()
                {
                    Cod = caf.Cod,
                    Descricao = caf.Descricao,
                    ChaveConjuntoDados = caf.ChaveConjuntoDados,
                    DataIntegracao = caf.DataIntegracao
                });

            switch (ordem)
            {
                case "Descricao":
                    retorno = direcaoOrdem == SortDirection.Ascending ? retorno.OrderBy(x => x.Descricao) : retorno.OrderByDescending(x => x.Descricao);
                    break;
                default:
                    retorno = retorno.OrderByDescending(x => x.Cod);
                    break;
            }

            return retorno;
        }

        /// <summary>
        /// Filters expressions by the parent data set code and orders them by Cod ascending; an
        /// unknown code gives an empty query, not an error.
        /// </summary>
        public IQueryable<MV_ConsultaRotinasAutomaticasBotrixConjuntoDadosExpressao> CarregarDadosConjuntoDadosExpresao(int codConjuntoDados)
        {
            var retorno = db
                .TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao
                .Where(caf => caf.CodRotinasAutomaticasBotrixConjuntoDados == codConjuntoDados)
                .OrderBy(caf => caf.Cod)
                .Select(caf => new MV_ConsultaRotinasAutomaticasBotrixConjuntoDadosExpressao()
                {
                    Cod = caf.Cod,
                    ExpressaoCrontab = caf.ExpressaoCrontab,
                    ExpressaoExcluir = caf.ExpressaoExcluir,
                    FiltroSQLConsulta = caf.FiltroSQLConsulta
                });

            return retorno;
        }
    }
}
