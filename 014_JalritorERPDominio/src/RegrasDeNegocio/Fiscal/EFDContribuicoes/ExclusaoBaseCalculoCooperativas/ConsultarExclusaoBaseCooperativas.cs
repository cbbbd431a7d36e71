/*
 * Builds a deferred, filtered and sorted query over the cooperative base-exclusion table.
 * RetornaQuery projects each row into MV_ExclusaoBaseCooperativas. CarregarDados then adds LinqKit
 * predicates from Filtros and one ordering picked by column name and direction. It returns the
 * query without running it, so nothing reaches the database until the caller enumerates the result
 * on the context held in _db.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ExclusaoBaseCalculoCooperativas.Entidades;
using System.Data.Entity;
using System.Linq;
using System.Linq.Expressions;
using LinqKit;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ExclusaoBaseCalculoCooperativas
{
    public class ConsultarExclusaoBaseCooperativas
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Uses the given context when one is passed, so callers can share one context and its
        /// tracked changes with the other classes here; otherwise it creates its own.
        /// </summary>
        public ConsultarExclusaoBaseCooperativas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Filtros must not be null. A filter value of zero or less skips that filter, so all-zero
        /// filters return every row in the default order.
        /// </summary>
        public IQueryable<MV_ExclusaoBaseCooperativas> CarregarDados(Filtros filtros)
        {
            var registros = RetornaQuery();

            // Starts from an always-true predicate, so each And below only narrows it and an unset
            // filter adds nothing.
            var where = PredicateBuilder.True<MV_ExclusaoBaseCooperativas>();
            if (filtros.CodEmpresasMatriz > 0)
                where = where.And(x => x.CodEmpresasMatriz == filtros.CodEmpresasMatriz);

            // This keeps the given period and every earlier one, not only that month: with AnoMes
            // 202403, rows for 202403 and 202312 both pass.
            if (filtros.AnoMes > 0)
                where = where.And(x => x.AnoMes <= filtros.AnoMes);

            if (filtros.Tipo > 0)
                where = where.And(x => x.Tipo == filtros.Tipo);

            // AsExpandable lets Entity Framework translate the predicate combined by
            // PredicateBuilder.And into SQL.
            registros = registros.AsExpandable().Where(where);

            string ordem = "";
            // Descending is used when DirecaoOrdem is null. Ordem is matched as an exact,
            // case-sensitive string, and an empty or unlisted value falls to the default case.
            var direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem))
                ordem = filtros.Ordem;
            if (filtros.DirecaoOrdem.HasValue)
                direcaoOrdem = filtros.DirecaoOrdem.GetValueOrDefault();

            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        registros = registros.OrderBy(x => x.Cod);
                    else
                        registros = registros.OrderByDescending(x => x.Cod);
                    break;
                case "CodEmpresasMatriz":
                    // Rows with the same CodEmpresasMatriz are then ordered newest period first,
                    // whichever direction is chosen.
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        registros = registros.OrderBy(x => x.CodEmpresasMatriz).ThenByDescending(x => x.AnoMes);
                    else
                        registros = registros.OrderByDescending(x => x.CodEmpresasMatriz).ThenByDescending(x => x.AnoMes);
                    break;
                case "Periodo":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        registros = registros.OrderBy(x => x.AnoMes);
                    else
                        registros = registros.OrderByDescending(x => x.AnoMes);
                    break;
                case "TipoDescricao":
                    // This sorts by the numeric Tipo value, so the order can differ from the
                    // alphabetical order of the descriptions.
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        registros = registros.OrderBy(x => x.Tipo);
                    else
                        registros = registros.OrderByDescending(x => x.Tipo);
                    break;
                case "CodigoContribuicao":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        registros = registros.OrderBy(x => x.CodigoContribuicao);
                    else
                        registros = registros.OrderByDescending(x => x.CodigoContribuicao);
                    break;
                case "ValorGeral":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        registros = registros.OrderBy(x => x.ValorGeral);
                    else
                        registros = registros.OrderByDescending(x => x.ValorGeral);
                    break;
                case "ValorEspecifico":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        registros = registros.OrderBy(x => x.ValorEspecifico);
                    else
                        registros = registros.OrderByDescending(x => x.ValorEspecifico);
                    break;
                default:
                    // The default is newest period first, then CodEmpresasMatriz ascending, and it
                    // ignores DirecaoOrdem.
                    registros = registros.OrderByDescending(x => x.AnoMes).ThenBy(x => x.CodEmpresasMatriz);
                    break;
            }

            return registros;
        }

        private IQueryable<MV_ExclusaoBaseCooperativas> RetornaQuery()
        {
            // A null CodEmpresasMatriz becomes 0, so such rows never match the CodEmpresasMatriz
            // filter, which applies only above zero.
            return _db.TAB_EFDContribuicoesExclusaoBaseCooperativa.Select(a => new MV_ExclusaoBaseCooperativas
            {
                Cod = a.Cod,
                CodEmpresasMatriz = a.CodEmpresasMatriz ?? 0,
                Tipo = a.Tipo,
                AnoMes = a.AnoMes,
                CodigoContribuicao = a.CodigoContribuicao,
                ValorGeral = a.ValorExclusaoGeral,
                ValorEspecifico = a.ValorExclusaoEspecifico
            });
        }

    }
}
