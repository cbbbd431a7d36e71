/*
 * Builds read queries over the report generator's filter and parameter rows, all run through one
 * shared database context. CarregarDados projects table rows into MV_FiltrosParametros and keeps
 * the rows of one report configuration, or, for a code of zero or less, the rows with no
 * configuration owned by the session user. It then sorts by a named column and returns a deferred
 * query that the caller enumerates. RetornaMaiorOrdemFiltrosParametrosGravada instead loads the
 * matching rows at once and returns their highest Ordem, or 0 when there are none.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Linq.Expressions;
    using LinqKit;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.Entidades;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;

    public class ConsultarFiltrosParametros
    {

        /// <summary>
        /// Context used by both queries; a caller-supplied one lets these queries see that caller's
        /// tracked changes, otherwise the instance creates its own.
        /// </summary>
        private DataBaseEntities _db;
        public ConsultarFiltrosParametros(DataBaseEntities db = null)
        {
            if (db != null) this._db = db;
            else this._db = new DataBaseEntities();
        }


        /// <summary>
        /// Nothing runs here: the returned IQueryable is executed only when the caller enumerates
        /// it. ordem must match a case label exactly, so an empty or unknown name falls to the
        /// default sort.
        /// </summary>
        public IQueryable<MV_FiltrosParametros> CarregarDados(int codGeradorRelatorios, string ordem = "", System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            var retorno = this._db.TAB_GeradorRelatoriosFiltrosParametros.Select(grf => new MV_FiltrosParametros()
            {
                Cod = grf.Cod,
                CodGeradorRelatorios = grf.CodGeradorRelatorios,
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
                ConsultaSQLComponentePersonalizado = grf.ConsultaSQLComponentePersonalizado,
                PermiteMultiplaSelecaoItens = grf.PermiteMultiplaSelecaoItens
            });

            // Starting from an always-true predicate lets each branch simply And its own condition
            // onto it.
            Expression<Func<MV_FiltrosParametros, bool>> predicate = PredicateBuilder.True<MV_FiltrosParametros>();
            // Example: codGeradorRelatorios 7 keeps rows with CodGeradorRelatorios 7 for any user;
            // 0 keeps rows with a null CodGeradorRelatorios and CodUsuarios equal to the session
            // user's Cod.
            if (codGeradorRelatorios > 0)
                predicate = predicate.And(x => x.CodGeradorRelatorios == codGeradorRelatorios);
            else
                predicate = predicate.And(x => x.CodGeradorRelatorios == null && x.CodUsuarios == this._db.SessionUser.Cod);
            // AsExpandable lets LinqKit expand the combined predicate into a form the Entity
            // Framework provider can translate.
            retorno = retorno.AsExpandable().Where(predicate);

            switch (ordem)
            {
                case "TipoRegistro":
                    // The default direction is Descending, so only an explicit Ascending sorts
                    // upward; for example, ordem "Nome" with no direction sorts by Nome
                    // descending.
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.TipoRegistro);
                    else
                        retorno = retorno.OrderByDescending(x => x.TipoRegistro);
                    break;
                case "Descricao":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.Descricao);
                    else
                        retorno = retorno.OrderByDescending(x => x.Descricao);
                    break;
                case "Componente":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.Componente);
                    else
                        retorno = retorno.OrderByDescending(x => x.Componente);
                    break;
                case "TipoComponente":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.TipoComponente);
                    else
                        retorno = retorno.OrderByDescending(x => x.TipoComponente);
                    break;
                case "Nome":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.Nome);
                    else
                        retorno = retorno.OrderByDescending(x => x.Nome);
                    break;
                case "Ordem":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.Ordem);
                    else
                        retorno = retorno.OrderByDescending(x => x.Ordem);
                    break;
                case "Opcional":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.Opcional);
                    else
                        retorno = retorno.OrderByDescending(x => x.Opcional);
                    break;
                case "PermiteMultiplaSelecaoItens":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.PermiteMultiplaSelecaoItens);
                    else
                        retorno = retorno.OrderByDescending(x => x.PermiteMultiplaSelecaoItens);
                    break;
                case "Operacao":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.Operacao);
                    else
                        retorno = retorno.OrderByDescending(x => x.Operacao);
                    break;
                case "TipoParametro":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.TipoParametro);
                    else
                        retorno = retorno.OrderByDescending(x => x.TipoParametro);
                    break;
                // Any other ordem, including the default empty string, sorts by Ordem and breaks
                // ties by Cod, giving a repeatable order.
                default:
                    retorno = retorno.OrderBy(x => x.Ordem).ThenBy(x => x.Cod);
                    break;
            }

            return retorno;
        }
        /// <summary>
        /// Unlike CarregarDados, the branch for a code of zero or less keeps every row with a null
        /// CodGeradorRelatorios, without restricting them to the session user.
        /// </summary>
        public int RetornaMaiorOrdemFiltrosParametrosGravada(int codConfiguracaoGeradorRelatorios)
        {
            var baseConsulta = this._db.TAB_GeradorRelatoriosFiltrosParametros.Select(grf => grf);

            Expression<Func<TAB_GeradorRelatoriosFiltrosParametros, bool>> predicate = PredicateBuilder.True<TAB_GeradorRelatoriosFiltrosParametros>();
            if (codConfiguracaoGeradorRelatorios > 0)
                predicate = predicate.And(x => x.CodGeradorRelatorios == codConfiguracaoGeradorRelatorios);
            else
                predicate = predicate.And(x => x.CodGeradorRelatorios == null);

            // ToList brings every matching row into memory, and Max is then taken over that list.
            List<TAB_GeradorRelatoriosFiltrosParametros> consulta = baseConsulta.AsExpandable().Where(predicate).ToList();

            // Max on an empty list throws InvalidOperationException, so the count check returns 0
            // instead; for stored orders 1, 3 and 2 the result is 3.
            if (consulta.Count > 0)
                return consulta.Max(x => x.Ordem);
            else
                return 0;
        }
    }
}
