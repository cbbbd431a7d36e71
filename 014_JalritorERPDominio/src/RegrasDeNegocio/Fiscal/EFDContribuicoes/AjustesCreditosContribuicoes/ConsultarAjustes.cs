/*
 * Builds a filtered and sorted query of adjustment records from one of two tables and returns it
 * unexecuted as an IQueryable. CarregarDados picks a private projection into MV_Ajustes according
 * to filtros.TipoAjuste, then adds optional conditions through a LinqKit predicate, and finally
 * applies an ordering chosen by column name and direction. Both projections read from the context
 * held in _db.
 */
using System.Linq;
using System.Web.UI.WebControls;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.AjustesCreditosContribuicoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.AjustesCreditosContribuicoes
{
    public class ConsultarAjustes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// When no context is passed, the instance creates its own, so every query it builds comes
        /// from that one context; passing a context lets a caller share it with other code.
        /// </summary>
        public ConsultarAjustes(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        /// <summary>
        /// Nothing runs against the database here; the query executes only when the caller
        /// enumerates it. filtros is read directly and must not be null.
        /// </summary>
        public IQueryable<MV_Ajustes> CarregarDados(Filtros filtros)
        {
            IQueryable<MV_Ajustes> query;


            // Any TipoAjuste value other than Credito gets the contribution query.
            if(filtros.TipoAjuste == TipoAjuste.Credito)
            {
                query = RetornaQueryCreditos();
            }
            else
            {
                query = RetornaQueryContribuicao();
            }

            var predicate = PredicateBuilder.True<MV_Ajustes>();


            predicate = predicate.And(x => x.TipoAjuste == filtros.TipoAjuste);

            // Zero or negative filter values mean no filter. Because the projections turn a null
            // CodEmpresasMatriz into 0, rows with no company never match a positive company
            // filter.
            if (filtros.CodEmpresasMatriz > 0) predicate = predicate.And(x => x.CodEmpresasMatriz == filtros.CodEmpresasMatriz);
            // AnoMes acts as an upper bound, not an exact match: a filter value of 5 keeps rows
            // whose AnoMes is 1 through 5.
            if (filtros.AnoMes > 0) predicate = predicate.And(x => x.AnoMes <= filtros.AnoMes);
            
            if (filtros.Tipo > 0) predicate = predicate.And(x => x.Tipo == filtros.Tipo);

            // AsExpandable lets LinqKit expand the combined predicate into an expression the query
            // provider can translate.
            query = query.AsExpandable().Where(predicate);
            var ordem = "";
            // With no direction given, every named sort runs descending.
            var direcao = SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem)) ordem = filtros.Ordem;
            // DirecaoOrdem is cast straight to SortDirection, so its value must match that enum.
            if (filtros.DirecaoOrdem != null) direcao = (SortDirection)filtros.DirecaoOrdem;

            // Column names are compared exactly and case-sensitively; an empty or unknown name
            // falls through to the default ordering.
            switch (ordem)
            {
                case "Cod":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Cod);
                    else
                        query = query.OrderByDescending(x => x.Cod);
                    break;
                case "CodEmpresasMatriz":
                    // Ties between companies are always broken by the most recent AnoMes first,
                    // whatever the chosen direction.
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.CodEmpresasMatriz).ThenByDescending(x => x.AnoMes);
                    else
                        query = query.OrderByDescending(x => x.CodEmpresasMatriz).ThenByDescending(x => x.AnoMes);
                    break;
                case "Periodo":
                    // The tie-breaker follows the active adjustment type and stays ascending in
                    // both directions.
                    if (direcao == SortDirection.Ascending)
                    {
                        if (filtros.TipoAjuste == TipoAjuste.Credito) query = query.OrderBy(x => x.AnoMes).ThenBy(x => x.CodigoCredito);
                        else query = query.OrderBy(x => x.AnoMes).ThenBy(x => x.CodigoContribuicao);
                    }
                    else
                    {
                        if (filtros.TipoAjuste == TipoAjuste.Credito) query = query.OrderByDescending(x => x.AnoMes).ThenBy(x => x.CodigoCredito);
                        else query = query.OrderByDescending(x => x.AnoMes).ThenBy(x => x.CodigoContribuicao);
                    }
                    break;
                // Sorts by the Tipo value itself, not by any description text.
                case "TipoDescricao":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Tipo);
                    else
                        query = query.OrderByDescending(x => x.Tipo);
                    break;
                // Only the credit projection fills CodigoCredito, so this sort orders real values
                // only when TipoAjuste is Credito.
                case "CodigoCredito":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.CodigoCredito);
                    else
                        query = query.OrderByDescending(x => x.CodigoCredito);
                    break;                
                // Only the contribution projection fills CodigoContribuicao. That projection turns
                // the code into text, so for example "10" can sort before "9".
                case "CodigoContribuicao":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.CodigoContribuicao);
                    else
                        query = query.OrderByDescending(x => x.CodigoContribuicao);
                    break;               
                case "CodigoAjuste":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.CodigoAjuste);
                    else
                        query = query.OrderByDescending(x => x.CodigoAjuste);
                    break;   
                
                // Sorts by the stored IndicadorAjuste value rather than its description.
                case "IndicadorAjusteDescricao":
                    if (direcao == SortDirection.Ascending) 
                        query = query.OrderBy(x => x.IndicadorAjuste);
                    else
                        query = query.OrderByDescending(x => x.IndicadorAjuste);
                    break;
                    
                case "NumeroDocumento":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.NumeroDocumento);
                    else
                        query = query.OrderByDescending(x => x.NumeroDocumento);
                    break;
                
                case "Valor":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Valor);
                    else
                        query = query.OrderByDescending(x => x.Valor);
                    break;
                    
                case "DataReferencia":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.DataReferencia);
                    else
                        query = query.OrderByDescending(x => x.DataReferencia);
                    break;

                // The default ordering puts the latest AnoMes first, then sorts by the active
                // type's code, then by Tipo.
                default:
                    if (filtros.TipoAjuste == TipoAjuste.Credito)
                        query = query.OrderByDescending(x => x.AnoMes).ThenBy(x => x.CodigoCredito).ThenBy(x => x.Tipo);
                    else
                        query = query.OrderByDescending(x => x.AnoMes).ThenBy(x => x.CodigoContribuicao).ThenBy(x => x.Tipo);
                    break;
            }

            return query;
        }


        private IQueryable<MV_Ajustes> RetornaQueryCreditos()
        {
            // TipoAjuste is set to a constant here. Null CodEmpresasMatriz and Valor become 0 so
            // that the company filter and the Valor sort see numbers.
            var query = _db.TAB_EFDContribuicoesM110M510.Select(a => new MV_Ajustes
            {
                Cod = a.Cod,
                CodEmpresasMatriz = a.CodEmpresasMatriz ?? 0,
                TipoAjuste = TipoAjuste.Credito,
                Tipo = a.Tipo,
                AnoMes = a.AnoMes,
                CodigoCredito = a.CodigoCredito,
                IndicadorAjuste = a.IndicadorAjuste,
                CodigoAjuste = a.CodigoAjuste,
                NumeroDocumento = a.NumeroDocumento,
                DescricaoAjuste = a.DescricaoAjuste,
                DataReferencia = a.DataReferencia,
                Valor = a.Valor ?? 0,
            });

            return query;
        }

        private IQueryable<MV_Ajustes> RetornaQueryContribuicao()
        {
            // Mirrors the credit projection but fills CodigoContribuicao and leaves CodigoCredito
            // unset. The code is converted with ToString inside the query, so this conversion runs
            // in the database query and not in memory.
            var query = _db.TAB_EFDContribuicoesM220M620.Select(a => new MV_Ajustes
            {
                Cod = a.Cod,
                CodEmpresasMatriz = a.CodEmpresasMatriz ?? 0,
                TipoAjuste = TipoAjuste.Contribuicao,
                Tipo = a.Tipo,
                AnoMes = a.AnoMes,
                CodigoContribuicao = (a.CodigoContribuicao).ToString(),
                IndicadorAjuste = a.IndicadorAjuste,
                CodigoAjuste = a.CodigoAjuste,
                NumeroDocumento = a.NumeroDocumento,
                DescricaoAjuste = a.DescricaoAjuste,
                DataReferencia = a.DataReferencia,
                Valor = a.Valor ?? 0,
            });

            return query;
        }
    }
}
