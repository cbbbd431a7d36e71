/*
 * Builds a deferred query of report-generator versions joined to the user who created each one,
 * and flags whether each version has a file, an SQL definition or custom filter parameters. The
 * caller gets back an IQueryable ordered by descending code. It is filtered either to one report's
 * versions or, when no report code is given, to versions with no report that the session user
 * created. Nothing runs against the database until the caller enumerates the result.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes.Entidades;
using System.Data.Entity;
using System.Linq;
using LinqKit;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes
{
    public class ConsultaVersoes
    {
        /// <summary>
        /// Every query is built on this context; when the caller passes one, the query runs against
        /// the caller's context.
        /// </summary>
        private DataBaseEntities _db;

        public ConsultaVersoes(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// The inner join leaves out any version whose CodUsuariosCriacao has no matching row in
        /// TAB_Usuarios. The three Any flags are computed inside the same query, not by separate
        /// calls per row.
        /// </summary>
        public IQueryable<MV_Versoes> CarregarDados(int codGeradorRelatorios, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var listaVersoes = _db.TAB_GeradorRelatoriosVersoes.Join(_db.TAB_Usuarios, grv => grv.CodUsuariosCriacao, u => u.Cod
                                                                     , (grv, u) => new MV_Versoes
                                                                     {
                                                                         Cod = grv.Cod
                                                                         , CodGeradorRelatorios = grv.CodGeradorRelatorios
                                                                         , CodUsuariosCriacao = grv.CodUsuariosCriacao
                                                                         , Versao = grv.Versao
                                                                         , DescricaoUsuarioCriacao = u.Descricao
                                                                         , Texto = grv.Texto
                                                                         , Data = grv.DataCriacao
                                                                         , Status = grv.Status
                                                                         , ExisteArquivo = _db.TAB_GeradorRelatoriosArquivos.Any(gra => gra.CodGeradorRelatoriosVersoes == grv.Cod)
                                                                         , ExisteDefinicaoSQL = _db.TAB_GeradorRelatoriosSQLs.Any(grs => grs.CodGeradorRelatoriosVersoes == grv.Cod)
                                                                         , ExsiteFiltrosParametros = _db.TAB_FiltrosParametrosPersonalizados.Any(fpp => fpp.CodGeradorRelatoriosVersoes == (int?)grv.Cod)
                                                                     }
                                                                    );

            // The predicate starts as always-true so that exactly one of the two conditions below
            // can be ANDed onto it.
            var pred = PredicateBuilder.True<MV_Versoes>();

            // A positive code such as 15 returns every version of report 15, whoever created it.
            // Zero or a negative code returns versions not yet attached to any report that were
            // created by the current session user.
            if(codGeradorRelatorios > 0)
                pred = pred.And(x => x.CodGeradorRelatorios == codGeradorRelatorios);
            else
                pred = pred.And(x => x.CodGeradorRelatorios == null && x.CodUsuariosCriacao == _db.SessionUser.Cod);

            // Ordering by Cod descending puts the highest codes first.
            listaVersoes = listaVersoes.OrderByDescending(x => x.Cod);

            // AsExpandable lets LinqKit expand the combined predicate into an expression Entity
            // Framework can translate. The filter is applied after the ordering.
            return listaVersoes.AsExpandable().Where(pred);
        }
    }
}
