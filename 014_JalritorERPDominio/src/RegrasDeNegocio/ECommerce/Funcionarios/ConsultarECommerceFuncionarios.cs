/*
 * Builds a deferred query that lists the employees linked to one e-commerce. Each link row is
 * joined to its employee to carry the employee's description. The result can be narrowed to one
 * employee and is sorted by a column name. Nothing runs against the database until the caller
 * enumerates the returned IQueryable, so any filters or paging the caller adds are folded into the
 * same SQL.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Funcionarios.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Funcionarios
{
    public class ConsultarECommerceFuncionarios
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A context passed in lets the query join the caller's unit of work. With null, a separate
        /// context is created and owned by this instance.
        /// </summary>
        public ConsultarECommerceFuncionarios(DataBaseEntities db = null)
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

        public IQueryable<MV_EcommerceFuncionarios> CarregarDados(int codEcommerce, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending, int codFuncionarios = 0)
        {
            // This is an inner join, so link rows whose employee code has no matching employee row
            // are left out of the result.
            var query = from ef in _db.TAB_ECommerceFuncionarios
                                  join fun in _db.TAB_Funcionarios on ef.CodFuncionarios equals fun.Cod
                                  where 
                                  ef.CodECommerce == codEcommerce
                                  select new MV_EcommerceFuncionarios
                                  {
                                      Cod = ef.Cod,
                                      CodECommerce = ef.CodECommerce,
                                      IntegracaoID = ef.IntegracaoID,
                                      CodFuncionarios = ef.CodFuncionarios,
                                      Funcionario = fun.Descricao
                                  };

            // The predicate starts as true, so with no filter added the Where below keeps every
            // row. A codFuncionarios of 0 or less means no employee filter.
            var predFiltro = PredicateBuilder.New<MV_EcommerceFuncionarios>(true);
            if (codFuncionarios > 0)
                predFiltro = predFiltro.And(x => x.CodFuncionarios == codFuncionarios);
            query = query.Where(predFiltro);


            // Unknown or empty sort names fall to the default order. Direction only affects the
            // two named columns, and any value other than Ascending sorts descending.
            switch (ordem)
            {
                case "Funcionario":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Funcionario) : query.OrderByDescending((x => x.Funcionario));
                    break;
                case "IntegracaoID":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.IntegracaoID) : query.OrderByDescending((x => x.IntegracaoID));
                    break;
                default:
                    // The default order is by employee code, highest first, whatever direcaoOrdem
                    // says.
                    query = query.OrderByDescending(x => x.CodFuncionarios).ThenBy(x => x.CodFuncionarios);
                    break;
            }

            return query;
        }
    }
}
