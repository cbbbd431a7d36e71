/*
 * Builds a query over remittance/return integration settings for a grid. Each row carries the
 * company and bank codes linked to it, and only rows the current user's permissions allow are
 * kept. The query is sorted by the grid's chosen column and returned unexecuted, so it runs later
 * on the same context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.IntegracaoRemessasRetornos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Controls;
using System;
using System.Linq;
using SortDirection = System.Web.UI.WebControls.SortDirection;
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.IntegracaoRemessasRetornos
{
    public class ConsultarIntegracaoRemessasRetornos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A caller can pass its own context so this query shares it; otherwise a new context is
        /// created.
        /// </summary>
        public ConsultarIntegracaoRemessasRetornos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        public IQueryable<MV_IntegracaoRemessasRetornos> CarregarDados(GridView gvwIntegracoesRemessasRetornos)
        {
            // The nested Where/Select lists sit inside the projection, so they become part of the
            // SQL rather than separate calls.
            var query = _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos
               .Select(irr => new MV_IntegracaoRemessasRetornos()
               {
                   Cod = irr.Cod,
                   Descricao = irr.Descricao,
                   CodEmpresas = _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas.Where(irre => irre.CodRotinasAutomaticasIntegracaoRemessasRetornos == irr.Cod).
                       Select(irre => irre.CodEmpresas).ToList(),
                   CodBancos = _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Where(irrb => irrb.CodRotinasAutomaticasIntegracaoRemessasRetornos == irr.Cod).
                       Select(irrb => irrb.CodBancos).ToList(),
               });

            var codEmpresasUsuario = new Permissao(_db).Empresas();
            var codBancosUsuario = new Permissao(_db).BancosUsuario();

            var predicate = PredicateBuilder.True<MV_IntegracaoRemessasRetornos>();
            // A setting with no linked companies passes for every user; otherwise one linked code
            // must be among the user's, e.g. linked [3, 7] with user [7] passes.
            predicate = predicate.And(x => x.CodEmpresas.Any(p => codEmpresasUsuario.Contains(p)) || x.CodEmpresas.Count == 0);
            predicate = predicate.And(x => x.CodBancos.Any(p => codBancosUsuario.Contains(p)) || x.CodBancos.Count == 0);
            // AsExpandable lets LinqKit inline the combined predicate so Entity Framework can
            // translate it.
            query = query.AsExpandable().Where(predicate);

            switch (gvwIntegracoesRemessasRetornos.OrderBy)
            {
                case "Descricao":
                    query = gvwIntegracoesRemessasRetornos.OrderByDirection == SortDirection.Ascending ? query.OrderBy(x => x.Descricao) : query.OrderByDescending(x => x.Descricao);
                    break;
                // Any other sort column, or none, falls back to the highest Cod first.
                default:
                    query = query.OrderByDescending(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
