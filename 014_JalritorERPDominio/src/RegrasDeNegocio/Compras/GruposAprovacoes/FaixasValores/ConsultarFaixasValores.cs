/*
 * Builds a deferred query of value ranges, projected into MV_FaixasValores for a listing. Rows are
 * filtered either by approval group or, when no group is given, by the session user, and then
 * sorted by the requested column. Nothing runs until the caller enumerates the returned
 * IQueryable, so paging or further filters compose into the same SQL query.
 */
using System.Linq;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio;
using System.Data.Entity;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores.Entidades;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores
{
    public class ConsultarFaixasValores
    {
        private DataBaseEntities _db;

        public ConsultarFaixasValores(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Carrega os valores a serem listados na consulta de grupo de aprovações
        /// </summary>
        /// <param name="codGruposAprovacoes">Código do grupo de aprovações</param>
        /// <param name="ordem">Campo de ordenação</param>
        /// <param name="direcaoOrdem">Direção da ordenação</param>
        /// <returns>Retorna uma lista no modelo MV</returns>
        public IQueryable<MV_FaixasValores> CarregarDados(int codGruposAprovacoes, string ordem = "", SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            var query = _db.TAB_GruposAprovacoesFaixasValores
                .Select
                (
                    gafv => new MV_FaixasValores()
                    {
                        Cod = gafv.Cod,
                        CodGruposAprovacoes = gafv.CodGruposAprovacoes ?? 0,
                        CodUsuarios = gafv.CodUsuarios ?? 0,
                        ValorInicial = gafv.ValorInicial,
                        ValorFinal = gafv.ValorFinal
                    }
                );
            // Starting from an always-true predicate lets the branch below append its condition
            // with And.
            var filtros = PredicateBuilder.True<MV_FaixasValores>();

            if (codGruposAprovacoes > 0)
                filtros = filtros.And(x => x.CodGruposAprovacoes == codGruposAprovacoes);
            else
                filtros = filtros.And(x => x.CodUsuarios == _db.SessionUser.Cod);

            // AsExpandable lets LinqKit expand the composed predicate so that Entity Framework can
            // translate it.
            query = query.AsExpandable().Where(filtros);

            // Example: ordem "ValorFinal" with Ascending sorts ValorFinal upward, and the default
            // direction is Descending; an empty or unknown ordem sorts by Cod ascending and
            // ignores direcaoOrdem.
            switch (ordem)
            {
                case "ValorInicial":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.ValorInicial) : query.OrderByDescending(x => x.ValorInicial);
                    break;
                case "ValorFinal":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.ValorFinal) : query.OrderByDescending(x => x.ValorFinal);
                    break;
                default:
                    query = query.OrderBy(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
