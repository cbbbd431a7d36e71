/*
 * Builds a deferred query that lists approval groups, each flattened with its product group and
 * cost centre descriptions when they exist. The query can be filtered by a text match on the group
 * description and is ordered by a named column. Nothing runs against the database here: the caller
 * gets an IQueryable and executes it on the same context.
 */
using System;
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;
using System.Linq.Expressions;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.Entidades;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes
{
    public class ConsultarGruposAprovacoes
    {
        private DataBaseEntities _db = null;


        public ConsultarGruposAprovacoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_GruposAprovacoes> CarregarDados(string pesquisa, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            IQueryable<TAB_GruposAprovacoes> query = _db.TAB_GruposAprovacoes;


            // Each GroupJoin followed by SelectMany over DefaultIfEmpty works as a left outer
            // join, so a group with no product group or cost centre still appears, with empty text
            // and code 0. Each step wraps the previous anonymous object, which is why the approval
            // group row is reached through ga.ga.ga.ga.
            IQueryable<MV_GruposAprovacoes> QueryPedidos = query.GroupJoin(_db.TAB_ProdutosGrupos, ga => ga.CodProdutosGrupos, x => (int?)x.Cod, (ga, g) => new { ga, g })
                .SelectMany(ga => ga.g.DefaultIfEmpty(), (ga, g) => new { ga, g })
                .GroupJoin(_db.TAB_CentrosCusto, ga => ga.ga.ga.CodCentrosCusto, x => (int?)x.Cod, (ga, cc) => new { ga, cc })
                .SelectMany(ga => ga.cc.DefaultIfEmpty(), (ga, cc) => new MV_GruposAprovacoes()
                {
                    Cod = ga.ga.ga.ga.Cod,
                    Descricao = ga.ga.ga.ga.Descricao,
                    CodProdutosGrupos = ga.ga.ga.ga.CodProdutosGrupos ?? 0,
                    Grupo = ga.ga.g == null ? String.Empty : ga.ga.g.Descricao,
                    CodCentrosCusto = ga.ga.ga.ga.CodCentrosCusto ?? 0,
                    CentroCusto = cc == null ? String.Empty : cc.Descricao
                }
                );

            if (!String.IsNullOrWhiteSpace(pesquisa))
            {
                // PredicateBuilder starts from true and ANDs in the description match, and
                // AsExpandable lets the query provider translate the composed expression.
                Expression<Func<MV_GruposAprovacoes, bool>> pred = PredicateBuilder.True<MV_GruposAprovacoes>();
                pred = pred.And(x => x.Descricao.Contains(pesquisa));

                QueryPedidos = QueryPedidos.AsExpandable().Where(pred);
            }

            switch (ordem)
            {
                case "Descricao":
                    QueryPedidos = (direcaoOrdem == SortDirection.Ascending) ? QueryPedidos.OrderBy(x => x.Descricao) : QueryPedidos.OrderByDescending(x => x.Descricao);
                    break;

                case "Grupo":
                    // "Grupo" sorts by the product group code rather than its description, and a
                    // missing group sorts as 0.
                    QueryPedidos = (direcaoOrdem == SortDirection.Ascending) ? QueryPedidos.OrderBy(x => x.CodProdutosGrupos) : QueryPedidos.OrderByDescending(x => x.CodProdutosGrupos);
                    break;

                case "CentroCusto":
                    QueryPedidos = (direcaoOrdem == SortDirection.Ascending) ? QueryPedidos.OrderBy(x => x.CodCentrosCusto) : QueryPedidos.OrderByDescending(x => x.CodCentrosCusto);
                    break;

                // Any other value, including the empty default, ignores direcaoOrdem and returns
                // the highest codes first.
                default:
                    QueryPedidos = QueryPedidos.OrderByDescending(x => x.Cod);
                    break;
            }

            return QueryPedidos;
        }
    }
}
