/*
 * Builds a filterable, sortable query over the lotes of conformity terms. CarregarDados pairs each
 * lote with its parent term, so a lote whose parent row is missing never appears. It then adds one
 * condition for each filter that is set and applies the requested ordering. The query is returned
 * without running, so it executes only when the caller enumerates it, and it needs the context to
 * still be open at that point.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade.Entidades;
using System;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade
{
    public class ConsultarTermosDeConformidadeLotes
    {
        /// <summary>
        /// Context that the returned query runs against. When the constructor receives a context,
        /// it shares it with the caller.
        /// </summary>
        DataBaseEntities _db;

        public ConsultarTermosDeConformidadeLotes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_TermosConformidadeLotes> CarregarDados(MV_TermosConformidadeLotes filtros,
            string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var result = _db.TAB_SementesTermosConformidade.SelectMany(r => _db.TAB_SementesTermosConformidadeLotes.Where(x => x.CodSementesTermosConformidade == r.Cod),
                        (r, l) => new MV_TermosConformidadeLotes
                        {
                            Cod = l.Cod,
                            CodSementesTermosConformidade = r.Cod,
                            Lote = l.Lote
                        }
            );

            // The predicate starts as always true, so with no filters set every lote matches. A
            // Cod or parent code of zero or less counts as unset, and so does a null or empty
            // Lote.
            var predicate = PredicateBuilder.True<MV_TermosConformidadeLotes>();
            if (filtros.Cod > 0)
                predicate = predicate.And(x => x.Cod == filtros.Cod);

            if (filtros.CodSementesTermosConformidade > 0)
                predicate = predicate.And(x => x.CodSementesTermosConformidade == filtros.CodSementesTermosConformidade);

            if (!string.IsNullOrEmpty(filtros.Lote))
                predicate = predicate.And(x => x.Lote.Equals(filtros.Lote));

            // AsExpandable lets the expressions composed with PredicateBuilder be translated by
            // the query provider.
            result = result.AsExpandable().Where(predicate);

            // Any other ordem, including the default empty string, sorts by Cod ascending and
            // ignores the direction. For example, ordem "" with Descending still gives ascending
            // Cod, while ordem "Lote" with the default direction gives descending Lote.
            switch (ordem)
            {
                case "Cod": result = (direcaoOrdem == SortDirection.Ascending) ? result.OrderBy(x => x.Cod) : result.OrderByDescending(x => x.Cod); break;
                case "CodSementesTermosConformidade": result = (direcaoOrdem == SortDirection.Ascending) ? result.OrderBy(x => x.CodSementesTermosConformidade) : result.OrderByDescending(x => x.CodSementesTermosConformidade); break;
                case "Lote": result = (direcaoOrdem == SortDirection.Ascending) ? result.OrderBy(x => x.Lote) : result.OrderByDescending(x => x.Lote); break;
                default: result = result.OrderBy(x => x.Cod); break;
            }

            return result;
        }
    }
}
