/*
 * Builds a deferred query of grain CPR contracts with their client names, filtered by a required
 * company and client and optionally by number and harvest, then sorted by a column chosen by name.
 * The query is returned unexecuted, so the caller does the paging and materialization.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraosCPR {

    using System;
    using System.Linq;
    using System.Web.UI.WebControls;
    using System.Linq.Expressions;
    using Evvavex.Util;
    using Util.UI.Mensagens;
    using Util.UI.Mensagens.Exception;
    using Repositorio;
    using Repositorio.ModelERP;
    using Entidades;
    using Util;
    using LinqKit;

    using MV = ContratosGraosCPR.Entidades.MV_ContratosGraosCPR;

    public class ConsultarContratosGraosCPR {

        #region Propriedades

        private DataBaseEntities db;

        #endregion

        #region Construtors

        /// <summary>
        /// Uses the given context when one is passed, so this query can share the caller's
        /// DataBaseEntities; otherwise it opens its own.
        /// </summary>
        public ConsultarContratosGraosCPR(DataBaseEntities db = null) {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        #endregion

        #region Carregar

        public IQueryable<MV> CarregarDados(FiltrosContratosGraosCPR filtros) {
            // Company and client are required: 0 raises a business-rule error tagged with that
            // property's name.
            if (filtros.CodEmpresas == 0)
                throw new RegraDeNegocioException("É obrigatório uma empresa.",
                    new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosContratosGraosCPR>(x => x.CodEmpresas)));

            if (filtros.CodClientes == 0)
                throw new RegraDeNegocioException("É obrigatório um cliente.",
                    new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosContratosGraosCPR>(x => x.CodClientes)));

            // Inner join, so contracts with no matching client row are left out. Numero is copied
            // from the contract key, and null columns become 0.
            var contratosCPR = db.TAB_ContratosGraosCPR
                .Join(db.TAB_Clientes, cpr => cpr.CodClientes, cli => cli.Cod, (cpr, cli) => new MV() {
                    Cod = cpr.Cod,
                    Numero = cpr.Cod,
                    CodEmpresas = cpr.CodEmpresas ?? 0,
                    CodClientes = cpr.CodClientes ?? 0,
                    
                    Cliente = cli.Descricao,

                    Quantidade = cpr.Quantidade ?? 0,
                    Preco = cpr.ValorSaca ?? 0,

                    Safra = cpr.Safra ?? 0
                });

            // Starts from an always-true predicate and ANDs each filter onto it. Since 0 was
            // rejected above, contracts whose null company or client became 0 never match.
            var predicate = PredicateBuilder.True<MV>();
            predicate = predicate.And<MV>(x => x.CodEmpresas == filtros.CodEmpresas);
            predicate = predicate.And<MV>(x => x.CodClientes == filtros.CodClientes);

            // Number and harvest are optional: 0 or below means no filter.
            if (filtros.Numero > 0)
                predicate = predicate.And<MV>(x => x.Numero == filtros.Numero);
            if (filtros.Safra > 0)
                predicate = predicate.And<MV>(x => x.Safra == filtros.Safra);

            // AsExpandable lets LinqKit expand the composed predicate so Entity Framework can
            // translate it.
            var query = contratosCPR.AsExpandable().Where(predicate);
            string ord = String.IsNullOrEmpty(filtros.Ordem) ? "" : filtros.Ordem;
            // A null direction means descending; for example, Ordem "Preco" with no direction
            // sorts from the highest price down.
            var dirOrd = filtros.DirecaoOrdem ?? SortDirection.Descending;

            switch (ord) {
                case "CodClientes":
                    query = dirOrd == SortDirection.Ascending ? query.OrderBy(x => x.CodClientes) : query.OrderByDescending(x => x.CodClientes);
                    break;
                case "Cliente":
                    query = dirOrd == SortDirection.Ascending ? query.OrderBy(x => x.Cliente) : query.OrderByDescending(x => x.Cliente);
                    break;
                case "Numero":
                    query = dirOrd == SortDirection.Ascending ? query.OrderBy(x => x.Numero) : query.OrderByDescending(x => x.Numero);
                    break;
                case "Safra":
                    query = dirOrd == SortDirection.Ascending ? query.OrderBy(x => x.Safra) : query.OrderByDescending(x => x.Safra);
                    break;
                case "Quantidade":
                    query = dirOrd == SortDirection.Ascending ? query.OrderBy(x => x.Quantidade) : query.OrderByDescending(x => x.Quantidade);
                    break;
                case "Preco":
                    query = dirOrd == SortDirection.Ascending ? query.OrderBy(x => x.Preco) : query.OrderByDescending(x => x.Preco);
                    break;
                // An empty or unknown name, such as "Cod", sorts by newest harvest, then number
                // ascending, and ignores the direction.
                default:
                    query = query.OrderByDescending(x => x.Safra).ThenBy(x => x.Numero);
                    break;
            }

            return query;
        }

        #endregion

    }

}
