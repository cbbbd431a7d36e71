/*
 * Builds a deferred query that lists Giver automatic routines next to their company and limits
 * them to the companies the current permission check allows. Each routine row is joined to its
 * company record, and a display label is formed from the company code and description. A LinqKit
 * predicate then filters by the allowed company codes. A sort chosen by column name is applied
 * last. Nothing runs against the database until the caller enumerates the returned IQueryable.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;
using System.Web.UI.WebControls;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver
{
    public class ConsultarRotinasAutomaticasGiver
    {
        private DataBaseEntities _db;

        #region Construtor
        public ConsultarRotinasAutomaticasGiver(DataBaseEntities db = null)
        {
            if (db != null)
            {
                _db = db;
            }
            else
            {
                _db = new DataBaseEntities();
            }
        }
        #endregion

        #region Carregar Dados
        /// <summary>
        /// An empty or unknown ordem falls through to the default sort, where direcaoOrdem is
        /// ignored.
        /// </summary>
        public IQueryable<MV_RotinasAutomaticasGiver> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            IQueryable<MV_RotinasAutomaticasGiver> query = (from rag in _db.TAB_RotinasAutomaticasGiver
                                                            join emp in _db.TAB_Empresas on rag.CodEmpresas equals emp.Cod
                                                            select new MV_RotinasAutomaticasGiver { Cod = rag.Cod, CodEmpresas = rag.CodEmpresas, Empresas = emp.Cod + " - " + emp.Descricao });

            // Company codes come from Permissao over the same context, so they can be composed
            // into this query instead of being loaded separately.
            var queryEmpresaUsuario = new Permissao(_db).Empresas(0);

            #region Filtros
            var predicate = PredicateBuilder.True<MV_RotinasAutomaticasGiver>();

            predicate = predicate.And(x => queryEmpresaUsuario.Contains(x.CodEmpresas));

            // AsExpandable lets LinqKit expand the composed predicate into an expression Entity
            // Framework can translate.
            query = query.AsExpandable().Where(predicate);
            #endregion

            #region Ordenar
            switch (ordem)
            {
                case "Cod":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Cod) : query.OrderByDescending(x => x.Cod);
                    break;

                case "Empresa":
                    // The "Empresa" column sorts by the numeric company code, not by the "code -
                    // description" label, so "10 - X" sorts after "9 - Y".
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.CodEmpresas) : query.OrderByDescending(x => x.CodEmpresas);
                    break;

                default:
                    // Descending by Cod, which places the newest keys first whenever no valid
                    // column is given.
                    query = query.OrderByDescending(x => x.Cod);
                    break;
            }
            #endregion

            return query;
        }
        #endregion
    }
}
