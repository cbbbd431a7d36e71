/*
 * Builds deferred queries over the withheld-at-source retention balance table, returning either
 * one row per stored record or one row per matrix company, period and nature indicator with PIS
 * and COFINS amounts summed separately. Both public methods project into MV_ValoresRetidosFonte,
 * AND together a LinqKit predicate from whichever filter fields are set, apply it through
 * AsExpandable, and pass the query to Ordenacao for ordering. Nothing runs against the database
 * here: callers get an IQueryable bound to the context in _db, so they must enumerate it while
 * that context is still alive.
 */
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI;
using System.Web.UI.WebControls;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ValoresRetidosFonte.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ValoresRetidosFonte
{
    public class ConsultarValoresRetidosFonte
    {
        /// <summary>
        /// Context that every query built by this instance reads from; each returned IQueryable
        /// stays tied to it.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// With no argument a new context is created; passing one lets the caller run these queries
        /// on a context it already holds.
        /// </summary>
        public ConsultarValoresRetidosFonte(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public IQueryable<MV_ValoresRetidosFonte> CarregarDados(Filtros filtros)
        {
            // A null CodEmpresasMatriz becomes 0 in the projection, so such rows never match a
            // positive company filter and appear only when that filter is off.
            IQueryable<MV_ValoresRetidosFonte> query = _db.TAB_EFDContribuicoesSaldosValoresRetidosFonte.Select(svr => new MV_ValoresRetidosFonte
                {
                    Cod = svr.Cod,
                    CodEmpresasMatriz = svr.CodEmpresasMatriz ?? 0,
                    AnoMes = svr.AnoMes,
                    Tipo = svr.Tipo,
                    IndicadorNaturezaRetencao = svr.IndicadorNaturezaRetencao,
                    ValorTotalRetencao = svr.ValorTotalRetencao,
                    ValorRetencaoDeduzida = svr.ValorRetencaoDeduzida,
                    ValorSaldoRetencao = svr.ValorSaldoRetencao
                });

            // Starts from an always-true predicate, so with no filters set every row passes and
            // each And below only narrows the result.
            Expression<System.Func<MV_ValoresRetidosFonte, bool>> predicativo = PredicateBuilder.True<MV_ValoresRetidosFonte>();

            // A value of zero or less means no filter; AnoMes and Tipo below follow the same rule.
            if (filtros.CodEmpresasMatriz > 0)
            {
                predicativo = predicativo.And(x => x.CodEmpresasMatriz == filtros.CodEmpresasMatriz);
            }

            if (filtros.AnoMes > 0)
            {
                predicativo = predicativo.And(x => x.AnoMes == filtros.AnoMes);
            }

            if (filtros.Tipo > 0)
            {
                predicativo = predicativo.And(x => x.Tipo == filtros.Tipo);
            }

            // A null or empty indicator skips this filter instead of matching empty values.
            if (!string.IsNullOrEmpty(filtros.IndicadorNaturezaRetencao))
            {
                predicativo = predicativo.And(x => x.IndicadorNaturezaRetencao.Equals(filtros.IndicadorNaturezaRetencao));
            }

            if (filtros.SomenteComSaldo)
            {
                // Only strictly positive balances pass; rows with a zero or negative balance are
                // dropped.
                predicativo = predicativo.And(x => x.ValorSaldoRetencao > 0);
            }

            // AsExpandable lets LinqKit inline the combined predicate so the provider receives a
            // plain expression it can translate.
            query = query.AsExpandable().Where(predicativo);
            // An empty key falls through to Ordenacao's default case, giving AnoMes descending
            // when the caller sets nothing.
            string ordem = "";
            SortDirection direcaoOrdem = SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem)) { ordem = filtros.Ordem; }
            // A supplied direction replaces the Descending default; a null one leaves it
            // unchanged.
            if (filtros.DirecaoOrdem != null) { direcaoOrdem = filtros.DirecaoOrdem ?? SortDirection.Ascending; }
            
            // Ordenacao replaces the query through the ref parameter, so the ordered query is what
            // gets returned.
            Ordenacao(ref ordem, ref direcaoOrdem, ref query);

            return query;
        }
        public IQueryable<MV_ValoresRetidosFonte> CarregarDadosAgrupado(Filtros filtros)
        {
            // Groups by company, period and indicator, so Cod and Tipo are not set on these rows;
            // each amount is a sum over one type only. Example: a group with PIS totals 100 and 50
            // and one COFINS total of 30 yields ValorTotalRetencaoPIS 150 and
            // ValorTotalRetencaoCOFINS 30.
            IQueryable<MV_ValoresRetidosFonte> query = _db.TAB_EFDContribuicoesSaldosValoresRetidosFonte
                .GroupBy(svr => new
                {
                    svr.CodEmpresasMatriz,
                    svr.AnoMes,
                    svr.IndicadorNaturezaRetencao,
                }, svr => new 
                {
                    svr
                })
                .Select(g => new MV_ValoresRetidosFonte
                    {
                        CodEmpresasMatriz = g.Key.CodEmpresasMatriz ?? 0,
                        AnoMes = g.Key.AnoMes,
                        IndicadorNaturezaRetencao = g.Key.IndicadorNaturezaRetencao,

                        ValorTotalRetencaoPIS = g.Where(x=>x.svr.Tipo == TipoPISCOFINS.PIS).Sum(x=>  x.svr.ValorTotalRetencao),
                        ValorRetencaoDeduzidaPIS = g.Where(x => x.svr.Tipo == TipoPISCOFINS.PIS).Sum(x => x.svr.ValorRetencaoDeduzida),
                        ValorTotalRetencaoCOFINS = g.Where(x => x.svr.Tipo == TipoPISCOFINS.COFINS).Sum(x=>  x.svr.ValorTotalRetencao),
                        ValorRetencaoDeduzidaCOFINS = g.Where(x => x.svr.Tipo == TipoPISCOFINS.COFINS).Sum(x => x.svr.ValorRetencaoDeduzida),

                        ValorSaldoRetencaoPIS = g.Where(x => x.svr.Tipo == TipoPISCOFINS.PIS).Sum(x => x.svr.ValorSaldoRetencao),
                        ValorSaldoRetencaoCOFINS = g.Where(x => x.svr.Tipo == TipoPISCOFINS.COFINS).Sum(x => x.svr.ValorSaldoRetencao)
                });

            // No Tipo filter here, because each grouped row already holds both the PIS and the
            // COFINS amounts.
            Expression<System.Func<MV_ValoresRetidosFonte, bool>> predicativo = PredicateBuilder.True<MV_ValoresRetidosFonte>();

            if (filtros.CodEmpresasMatriz > 0)
            {
                predicativo = predicativo.And(x => x.CodEmpresasMatriz == filtros.CodEmpresasMatriz);
            }

            if (filtros.AnoMes > 0)
            {
                predicativo = predicativo.And(x => x.AnoMes == filtros.AnoMes);
            }

            if (!string.IsNullOrEmpty(filtros.IndicadorNaturezaRetencao))
            {
                predicativo = predicativo.And(x => x.IndicadorNaturezaRetencao.Equals(filtros.IndicadorNaturezaRetencao));
            }

            if (filtros.SomenteComSaldo)
            {
                // Keeps a group when either tax still has a positive balance; PIS 0 with COFINS 12
                // is kept, while 0 for both is dropped.
                predicativo = predicativo.And(x => x.ValorSaldoRetencaoPIS > 0 || x.ValorSaldoRetencaoCOFINS > 0);
            }

            // The filters run against the grouped projection, so company, period and indicator
            // conditions apply to the group keys.
            query = query.AsExpandable().Where(predicativo);
            string ordem = "";
            SortDirection direcaoOrdem = SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem)) { ordem = filtros.Ordem; }
            if (filtros.DirecaoOrdem != null) { direcaoOrdem = filtros.DirecaoOrdem ?? SortDirection.Ascending; }

            Ordenacao(ref ordem, ref direcaoOrdem, ref query);

            return query;
        }

        /// <summary>
        /// Maps a column key to an ordering; an empty or unknown key falls to AnoMes descending,
        /// and any direction other than Ascending sorts descending.
        /// </summary>
        private void Ordenacao(ref string ordem, ref SortDirection direcaoOrdem, ref IQueryable<MV_ValoresRetidosFonte> query)
        {
            switch (ordem)
            {
                // Cod is set only by CarregarDados' projection; grouped rows carry the default
                // value.
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.Cod);
                    }
                    else
                    {
                        query = query.OrderByDescending(x => x.Cod);
                    }
                    break;
                case "CodEmpresasMatriz":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        // Ties within a company are always broken by the most recent period first,
                        // whatever the chosen direction.
                        query = query.OrderBy(x => x.CodEmpresasMatriz).ThenByDescending(x => x.AnoMes);
                    }
                    else
                    {
                        query = query.OrderByDescending(x => x.CodEmpresasMatriz).ThenByDescending(x => x.AnoMes);
                    }
                    break;
                // The key is "Periodo" even though the column it sorts by is AnoMes.
                case "Periodo":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.AnoMes);
                    }
                    else
                    {
                        query = query.OrderByDescending(x => x.AnoMes);
                    }
                    break;
                case "IndicadorNaturezaRetencao":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.IndicadorNaturezaRetencao);
                    }
                    else
                    {
                        query = query.OrderByDescending(x => x.IndicadorNaturezaRetencao);
                    }
                    break;
                // This PIS/COFINS amount column and the ones after it are filled only by
                // CarregarDadosAgrupado's projection.
                case "ValorTotalRetencaoPIS":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.ValorTotalRetencaoPIS);
                    }
                    else
                    {
                        query = query.OrderByDescending(x => x.ValorTotalRetencaoPIS);
                    }
                    break;
                case "ValorRetencaoDeduzidaPIS":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.ValorRetencaoDeduzidaPIS);
                    }
                    else
                    {
                        query = query.OrderByDescending(x => x.ValorRetencaoDeduzidaPIS);
                    }
                    break;
                case "ValorTotalRetencaoCOFINS":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.ValorTotalRetencaoCOFINS);
                    }
                    else
                    {
                        query = query.OrderByDescending(x => x.ValorTotalRetencaoCOFINS);
                    }
                    break;
                case "ValorRetencaoDeduzidaCOFINS":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.ValorRetencaoDeduzidaCOFINS);
                    }
                    else
                    {
                        query = query.OrderByDescending(x => x.ValorRetencaoDeduzidaCOFINS);
                    }
                    break;
                case "ValorSaldoRetencaoPIS":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.ValorSaldoRetencaoPIS);
                    }
                    else
                    {
                        query = query.OrderByDescending(x => x.ValorSaldoRetencaoPIS);
                    }
                    break;
                case "ValorSaldoRetencaoCOFINS":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.ValorSaldoRetencaoCOFINS);
                    }
                    else
                    {
                        query = query.OrderByDescending(x => x.ValorSaldoRetencaoCOFINS);
                    }
                    break;
                // Covers the empty key as well as any unrecognised one, so the query is always
                // ordered.
                default:
                    query = query.OrderByDescending(x => x.AnoMes);
                    break;
            }
        }
    }
}
