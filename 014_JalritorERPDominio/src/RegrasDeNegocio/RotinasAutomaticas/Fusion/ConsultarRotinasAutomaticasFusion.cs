/*
 * Builds a deferred query over Fusion routine records. It joins each record to its company and
 * expedition status to build display labels, limits the result to the company codes returned by
 * Permissao.Empresas(), and orders it by a named column. Nothing runs against the database until
 * the caller enumerates the returned IQueryable, so the caller decides paging and materialization.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Fusion.Entidades;
using System.Linq;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Fusion
{
    public class ConsultarRotinasAutomaticasFusion
    {
        private DataBaseEntities _db;

        public ConsultarRotinasAutomaticasFusion(DataBaseEntities db = null)
        {
            if (db != null) this._db = db;
            else this._db = new DataBaseEntities();
        }

        public IQueryable<MV_RotinasAutomaticasFusion> CarregarDados(string ordem = "", System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            // Both joins are inner joins, so a record whose CodEmpresas or CodExpedicaoStatus has
            // no matching row is left out. Each label joins code and description; for example,
            // status 2 described as "Enviado" gives "2 - Enviado".
            var query = _db.TAB_RotinasAutomaticasFusion
                .Join(
                    _db.TAB_Empresas,
                    raf => raf.CodEmpresas,
                    emp => emp.Cod,
                    (raf, emp) => new { raf, emp }
                )
                .Join(
                    _db.TAB_ExpedicaoStatus,
                    raf => raf.raf.CodExpedicaoStatus,
                    exs => exs.Cod,
                    (raf, exs) => new MV_RotinasAutomaticasFusion()
                    {
                        Cod = raf.raf.Cod,
                        CodEmpresas = raf.raf.CodEmpresas,
                        Empresas = raf.raf.CodEmpresas + " - " + raf.emp.Descricao,
                        CodExpedicaoStatus = raf.raf.CodExpedicaoStatus,
                        ExpedicaoStatus = exs.Cod + " - " + exs.Descricao
                    }
                );

            // This uses the same context, and the resulting company codes are matched against
            // CodEmpresas in the filter below.
            var queryEmpresaUsuario = new Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Permissao(_db).Empresas();

            // PredicateBuilder.True starts from a predicate that always passes, so And can add the
            // company restriction. AsExpandable lets LinqKit expand the combined expression before
            // the provider translates it.
            var filtro = LinqKit.PredicateBuilder.True<MV_RotinasAutomaticasFusion>();
            filtro = filtro.And(x => queryEmpresaUsuario.Contains(x.CodEmpresas));
            query = query.AsExpandable().Where(filtro);

            // Empresa and ExpedicaoStatus sort by numeric code, not by the label text. An unknown
            // or empty ordem falls to the default.
            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        query = query.OrderBy(x => x.Cod);
                    else
                        query = query.OrderByDescending(x => x.Cod);

                    break;

                case "Empresa":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        query = query.OrderBy(x => x.CodEmpresas);
                    else
                        query = query.OrderByDescending(x => x.CodEmpresas);

                    break;

                case "ExpedicaoStatus":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        query = query.OrderBy(x => x.CodExpedicaoStatus);
                    else
                        query = query.OrderByDescending(x => x.CodExpedicaoStatus);

                    break;

                // The default ignores direcaoOrdem, so an empty ordem with Ascending still sorts
                // Cod descending.
                default:
                    query = query.OrderByDescending(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
