/*
 * Reads the custom filter and parameter definitions stored in TAB_FiltrosParametrosPersonalizados
 * for either a report generator version or a dashboard indicator. CarregarDados projects each row
 * into MV_FiltrosParametros, narrows the rows with a LinqKit predicate chosen by origin and owner
 * code, and applies a column sort picked by name. It returns a query that has not yet run.
 * RetornaMaiorOrdemFiltrosParametrosGravada runs its own query at once and returns the highest
 * stored Ordem. Both methods read through the one context held by the instance.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;
using System.Web.UI.WebControls;
using Evvavex.Util;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros
{
    public class ConsultarFiltrosParametros
    {
        /// <summary>
        /// Context used by every query in this class; its SessionUser supplies the owner for rows
        /// that are not yet linked.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Uses the given context when one is supplied, so these reads share the caller's context
        /// and session user; otherwise it creates a new one.
        /// </summary>
        public ConsultarFiltrosParametros(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Builds the filtered and ordered query without running it, and the caller enumerates or
        /// pages it. With every default, it lists report generator rows that belong to the session
        /// user and have no version yet, ordered by Ordem then Cod.
        /// </summary>
        public IQueryable<MV_FiltrosParametros> CarregarDados(int codOrigem = 0, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending, OrigemFiltrosParametros origem = OrigemFiltrosParametros.GeradorRelatorios)
        {
            var query = (from grf in _db.TAB_FiltrosParametrosPersonalizados
                         select new MV_FiltrosParametros
                         {
                             Cod = grf.Cod,
                             CodGeradorRelatoriosVersoes = grf.CodGeradorRelatoriosVersoes,
                             CodIndicadoresNewDashboards = grf.CodIndicadoresNewDashboards,
                             CodUsuarios = grf.CodUsuarios,
                             TipoRegistro = grf.TipoRegistro,
                             TipoParametro = grf.TipoParametro,
                             Descricao = grf.Descricao,
                             Nome = grf.Nome,
                             Opcional = grf.Opcional,
                             Ordem = grf.Ordem,
                             Componente = grf.Componente,
                             TipoComponente = grf.TipoComponente,
                             TipoCampo = grf.TipoCampo,
                             Operacao = grf.Operacao,
                             ConsultaSQLComponentePersonalizado=grf.ConsultaSQLComponentePersonalizado,
                             PermiteMultiplaSelecaoItens = grf.PermiteMultiplaSelecaoItens,
                             Origem = grf.Origem,
                             SolicitarParametroEmTela = grf.SolicitarParametroEmTela,
                             ConsultaSQLParametro=grf.ConsultaSQLParametro,
                             CarregarInscricoesCliente=grf.CarregarInscricoesCliente,
                             CarregarGrupoEconomicoCliente= grf.CarregarGrupoEconomicoCliente
                         });

            // Starts from an always-true predicate so each branch below only has to And its
            // condition onto it.
            var predicate = PredicateBuilder.True<MV_FiltrosParametros>();

            // A positive codOrigem selects rows linked to that report version or dashboard
            // indicator. Zero or a negative value selects rows with no link (null or 0), limited
            // to the session user. Any origem other than GeradorRelatorios takes the dashboard
            // branch. For example, codOrigem 5 with IndicadoresDashboards keeps rows where
            // CodIndicadoresNewDashboards is 5 and Origem is IndicadoresDashboards.
            if (codOrigem > 0)
                if (origem.Equals(OrigemFiltrosParametros.GeradorRelatorios))
                    predicate = predicate.And(x => x.CodGeradorRelatoriosVersoes == codOrigem && x.Origem == OrigemFiltrosParametros.GeradorRelatorios);
                else
                    predicate = predicate.And(x => x.CodIndicadoresNewDashboards == codOrigem && x.Origem == OrigemFiltrosParametros.IndicadoresDashboards);
            else
            if (origem.Equals(OrigemFiltrosParametros.GeradorRelatorios))
                predicate = predicate.And(x => (x.CodGeradorRelatoriosVersoes ?? 0) == 0 && x.CodUsuarios == _db.SessionUser.Cod && x.Origem == OrigemFiltrosParametros.GeradorRelatorios);
            else
                predicate = predicate.And(x => (x.CodIndicadoresNewDashboards ?? 0) == 0 && x.CodUsuarios == _db.SessionUser.Cod && x.Origem == OrigemFiltrosParametros.IndicadoresDashboards);

            // LinqKit needs AsExpandable to expand the predicate composed above before Entity
            // Framework translates the query.
            query = query.AsExpandable().Where(predicate);

            // Column names match case-sensitively, and an unknown or empty name falls to the
            // default sort. Any direction other than Ascending sorts descending.
            switch (ordem)
            {
                case "TipoRegistro":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.TipoRegistro);
                    else
                        query = query.OrderByDescending(x => x.TipoRegistro);
                    break;
                case "Descricao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Descricao);
                    else
                        query = query.OrderByDescending(x => x.Descricao);
                    break;
                case "Componente":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Componente);
                    else
                        query = query.OrderByDescending(x => x.Componente);
                    break;
                case "TipoComponente":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.TipoComponente);
                    else
                        query = query.OrderByDescending(x => x.TipoComponente);
                    break;
                case "Nome":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Nome);
                    else
                        query = query.OrderByDescending(x => x.Nome);
                    break;
                case "Ordem":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Ordem);
                    else
                        query = query.OrderByDescending(x => x.Ordem);
                    break;
                case "Opcional":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Opcional);
                    else
                        query = query.OrderByDescending(x => x.Opcional);
                    break;
                case "PermiteMultiplaSelecaoItens":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.PermiteMultiplaSelecaoItens);
                    else
                        query = query.OrderByDescending(x => x.PermiteMultiplaSelecaoItens);
                    break;
                case "Operacao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Operacao);
                    else
                        query = query.OrderByDescending(x => x.Operacao);
                    break;
                case "TipoParametro":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.TipoParametro);
                    else
                        query = query.OrderByDescending(x => x.TipoParametro);
                    break;
                // The default ignores direcaoOrdem and sorts by Ordem ascending. Cod breaks ties,
                // so rows with equal Ordem come out in a fixed order.
                default:
                    query = query.OrderBy(x => x.Ordem).ThenBy(x=> x.Cod);
                    break;
            }
            return query;
        }

        /// <summary>
        /// Returns the largest Ordem among the rows for the given report version or dashboard
        /// indicator, or 0 when there are none. For example, stored orders 1, 3 and 2 give 3.
        /// </summary>
        public int RetornaMaiorOrdemFiltrosParametrosGravada(int codOrigem, OrigemFiltrosParametros origem)
        {
            var query = (from grf in _db.TAB_FiltrosParametrosPersonalizados
                         select grf);

            var predicate = PredicateBuilder.True<TAB_FiltrosParametrosPersonalizados>();

            // Only the code column of the chosen origin is tested. A codOrigem of 0 or less
            // matches rows whose code is null.
            if (origem.Equals(OrigemFiltrosParametros.GeradorRelatorios))
            {
                if (codOrigem > 0)
                    predicate = predicate.And(x => x.CodGeradorRelatoriosVersoes == codOrigem);
                else
                    predicate = predicate.And(x => x.CodGeradorRelatoriosVersoes == null);
            }
            else
            {
                if (codOrigem > 0)
                    predicate = predicate.And(x => x.CodIndicadoresNewDashboards == codOrigem);
                else
                    predicate = predicate.And(x => x.CodIndicadoresNewDashboards == null);
            }

            // The matching rows are loaded into memory with ToList and the maximum is taken there.
            // The count check avoids calling Max on an empty list, which would throw.
            var listafiltrosCadastrados = query.AsExpandable().Where(predicate).ToList();

            if (listafiltrosCadastrados.Count > 0)
                return listafiltrosCadastrados.Max(x => x.Ordem);
            else
                return 0;
        }
    }
}
