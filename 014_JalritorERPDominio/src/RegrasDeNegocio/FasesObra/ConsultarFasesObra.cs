/*
 * Builds a filtered, sorted query of work-phase configurations projected to the view model.
 * Filters are combined with a LinqKit predicate. Expansion is applied before the Where so the
 * combined expression can be translated. The query is returned unexecuted, so callers can page or
 * further filter it before it runs.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FasesObra.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FasesObra
{
    public class ConsultarFasesObra
    {
        private DataBaseEntities _db;

        public ConsultarFasesObra(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// ordem accepts "Descricao" or "Tipo"; any other value, including the empty default, sorts
        /// by code ascending and ignores direcaoOrdem.
        /// </summary>
        public IQueryable<MV_FasesObra> CarregarDados(FiltrosFasesObra filtros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = from f in _db.TAB_ConfiguradorFasesObra
                        select new MV_FasesObra
                        {
                            Cod = f.Cod,
                            Descricao = f.Descricao,
                            Tipo = f.Tipo
                        };

            #region FILTROS

            // Starts from an always-true predicate so each optional filter can be ANDed on without
            // special-casing the first one.
            Expression<Func<MV_FasesObra, bool>> predicate = PredicateBuilder.True<MV_FasesObra>();

            if (!string.IsNullOrWhiteSpace(filtros.Descricao))
                predicate = predicate.And(x => x.Descricao.Contains(filtros.Descricao));

            if (filtros.Tipo != Tipo.Todos)
                predicate = predicate.And(x => x.Tipo == filtros.Tipo);

            // AsExpandable lets the provider translate the predicate built by
            // PredicateBuilder.And, which combines expressions in a form the query provider cannot
            // handle directly.
            query = query.AsExpandable().Where(predicate);

            #endregion

            switch (ordem)
            {
                case "Descricao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Descricao);
                    else
                        query = query.OrderByDescending(x => x.Descricao);
                    break;
                case "Tipo":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Tipo);
                    else
                        query = query.OrderByDescending(x => x.Tipo);
                    break;
                default:
                    query = query.OrderBy(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
