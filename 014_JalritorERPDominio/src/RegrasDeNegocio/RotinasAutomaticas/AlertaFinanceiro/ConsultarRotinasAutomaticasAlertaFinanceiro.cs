/*
 * Builds a deferred query of financial-alert routines, each projected with its description, day
 * count, analysis fields and the codes of the companies linked to it. The query keeps only
 * routines linked to at least one company the user may access, or linked to no company at all. It
 * then applies the caller's sort. Nothing runs against the database until the caller enumerates
 * the returned IQueryable.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.Entidades;
using System.Web.UI.WebControls;
using System.Data;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using System.Web.UI;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos;
using System.Web;
using System.Net.Http;
using System.Security;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using System.Data.Entity;
using NCrontab;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro
{
    public class ConsultarRotinasAutomaticasAlertaFinanceiro
    {
        DataBaseEntities db;

        /// <summary>
        /// When a context is passed in, these queries share it with the caller; otherwise this
        /// instance creates and keeps its own.
        /// </summary>
        public ConsultarRotinasAutomaticasAlertaFinanceiro(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_ConsultaRotinasAutomaticasAlertaFinanceiro> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = db.TAB_RotinasAutomaticasAlertaFinanceiro.Select(caf => new MV_ConsultaRotinasAutomaticasAlertaFinanceiro()
            {
                Cod      = caf.Cod,
                Descricao = caf.Descricao,
                DiasAlerta = caf.NumeroDias,
                DataAnalise = caf.TipoAnaliseData,
                TipoAnalise = caf.TipoAnalise,
                CodEmpresas  = db.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.Where(emp => emp.CodRotinasAutomaticasAlertaFinanceiro == caf.Cod).Select(emp => emp.CodEmpresas).ToList()
            });

            // Company codes from the permission check, matched against each routine's CodEmpresas
            // in the filter below.
            var queryEmpresaUsuario = new Permissao(db).Empresas(0);
            Expression<Func<MV_ConsultaRotinasAutomaticasAlertaFinanceiro, bool>> where = PredicateBuilder.True<MV_ConsultaRotinasAutomaticasAlertaFinanceiro>();

            where = where.And(x => x.CodEmpresas.Any(p => queryEmpresaUsuario.Contains(p)) || x.CodEmpresas.Count == 0);

            // AsExpandable lets LinqKit expand the predicate built with PredicateBuilder before
            // Entity Framework translates it.
            query = query.AsExpandable().Where(where);

            switch (ordem)
            {
                case "Descricao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Descricao);
                    else
                        query = query.OrderByDescending(x => x.Descricao);
                    break;

                case "DiasAlerta":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.DiasAlerta);
                    else
                        query = query.OrderByDescending(x => x.DiasAlerta);
                    break;

                // Any other value, including the empty default, ignores direcaoOrdem: for example,
                // "Cod" with Ascending still puts the highest Cod first.
                default:
                    query = query.OrderByDescending(x => x.Cod);
                    break;
            }

            return query;
        }


    }
}
