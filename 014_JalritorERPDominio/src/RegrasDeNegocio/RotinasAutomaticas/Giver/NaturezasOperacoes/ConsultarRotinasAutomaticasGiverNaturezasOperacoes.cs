/*
 * Builds a deferred query of the nature-of-operation links of a Giver routine. It joins them with
 * TAB_NaturezaOperacao so that each row carries a readable label. Rows are filtered by routine
 * code, or by the session user's code when no routine code is given, and then ordered by the
 * requested column. Nothing runs against the database until the caller enumerates the returned
 * IQueryable.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.NaturezasOperacoes.Entidades;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.NaturezasOperacoes
{
    public class ConsultarRotinasAutomaticasGiverNaturezasOperacoes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Reuses a context that is passed in so this query can share it with other classes' work;
        /// without one, it creates its own DataBaseEntities.
        /// </summary>
        public ConsultarRotinasAutomaticasGiverNaturezasOperacoes(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

		public IQueryable<MV_RotinasAutomaticasGiverNaturezasOperacoes> CarregarDados(int codRotinasAutomaticasGiver, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Inner join: a link whose CodNaturezasOperacoes matches no TAB_NaturezaOperacao.Cod
            // is dropped. The label joins code and description, so 12 and "Venda" give "12 -
            // Venda". Null routine and user codes become 0.
            var mvRotinasAutomaticasGiverNaturezasOperacoes = _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes
                .Join(
                    _db.TAB_NaturezaOperacao,
                    ragn => ragn.CodNaturezasOperacoes,
                    nat => nat.Cod,
                    (ragn, nat) => new MV_RotinasAutomaticasGiverNaturezasOperacoes()
                    {
                        Cod = ragn.Cod,
                        CodNaturezasOperacoes = ragn.CodNaturezasOperacoes,
                        NaturezasOperacoes = nat.Cod + " - " + nat.Descricao,
                        CodRotinasAutomaticasGiver = ragn.CodRotinasAutomaticasGiver ?? 0,
                        CodUsuarios = ragn.CodUsuarios ?? 0
                    });

            // Starts from an always-true predicate so that exactly one condition can be ANDed to
            // it below.
            var predicateWhere = PredicateBuilder.True<MV_RotinasAutomaticasGiverNaturezasOperacoes>();

            // For a zero or negative routine code, rows are matched by the session user's code
            // instead of by routine.
            if (codRotinasAutomaticasGiver > 0)
                predicateWhere = predicateWhere.And(x => x.CodRotinasAutomaticasGiver == codRotinasAutomaticasGiver);
            else
                predicateWhere = predicateWhere.And(x => x.CodUsuarios == _db.SessionUser.Cod);

            // AsExpandable lets LINQ to Entities translate the expression built by
            // PredicateBuilder.
            mvRotinasAutomaticasGiverNaturezasOperacoes = mvRotinasAutomaticasGiverNaturezasOperacoes.AsExpandable().Where(predicateWhere);

            // An empty or unknown ordem, including the default "", falls back to Cod descending,
            // and direcaoOrdem is ignored in that case.
            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending)
                        mvRotinasAutomaticasGiverNaturezasOperacoes = mvRotinasAutomaticasGiverNaturezasOperacoes.OrderBy(x => x.Cod);
                    else
                        mvRotinasAutomaticasGiverNaturezasOperacoes = mvRotinasAutomaticasGiverNaturezasOperacoes.OrderByDescending(x => x.Cod);
                    break;
                // Sorts by the combined text label, so codes compare as strings: ascending, "10 -
                // ..." comes before "9 - ...".
                case "NaturezaOperacao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        mvRotinasAutomaticasGiverNaturezasOperacoes = mvRotinasAutomaticasGiverNaturezasOperacoes.OrderBy(x => x.NaturezasOperacoes);
                    else
                        mvRotinasAutomaticasGiverNaturezasOperacoes = mvRotinasAutomaticasGiverNaturezasOperacoes.OrderByDescending(x => x.NaturezasOperacoes);
                    break;
                default:
                    mvRotinasAutomaticasGiverNaturezasOperacoes = mvRotinasAutomaticasGiverNaturezasOperacoes.OrderByDescending(x => x.Cod);
                    break;
            }

            return mvRotinasAutomaticasGiverNaturezasOperacoes;
        }
    }
}
