/*
 * Builds a query of the e-commerce/operation-nature links that belong to one e-commerce. Each link
 * is joined to its operation nature's description and projected into MV_EcommerceNaturezaOperacao.
 * The query can be filtered by operation nature and sorted by column name. Nothing runs against
 * the database until the caller enumerates the returned IQueryable.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.NaturezaOperacao.Entidades;
using Jalritor.Util;
using LinqKit;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.NaturezaOperacao {
    public class ConsultarECommerceNaturezaOperacao {
        private DataBaseEntities _db;

        #region Construtores

        /// <summary>
        /// Passing an existing context lets this query share it with other operations; without one
        /// a new context is created.
        /// </summary>
        public ConsultarECommerceNaturezaOperacao(DataBaseEntities db = null) {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        #endregion

        #region Métodos Publicos

        /// <summary>
        /// ordem selects the sort column by exact name, and null, empty or any unknown name falls
        /// back to the default order. Any direction other than Ascending sorts descending.
        /// </summary>
        public IQueryable<MV_EcommerceNaturezaOperacao> CarregarDados(int codEcommerce, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending, int codNaturezaOperacao = 0) {
            // This is an inner join, so link rows whose CodNaturezaOperacao has no matching
            // TAB_NaturezaOperacao are left out.
            var enNatureza = _db.TAB_ECommerceNaturezaOperacao.Join(_db.TAB_NaturezaOperacao, en => en.CodNaturezaOperacao, nat => nat.Cod, (en, nat) => new { en, nat })
                .Where(h => h.en.CodECommerce == codEcommerce)
                .Select(x => new MV_EcommerceNaturezaOperacao {
                    Cod = x.en.Cod,
                    CodECommerce = x.en.CodECommerce,
                    IntegracaoID = x.en.IntegracaoID,
                    CodNaturezaOperacao = x.en.CodNaturezaOperacao,
                    NaturezaOperacao = x.nat.Descricao,
                });

            // The predicate starts as always-true, so a codNaturezaOperacao of 0 or less adds no
            // filter; a value of 7 keeps only rows with CodNaturezaOperacao 7.
            var predicate = PredicateBuilder.True<MV_EcommerceNaturezaOperacao>();

            if (codNaturezaOperacao > 0)
                predicate = predicate.And(x => x.CodNaturezaOperacao == codNaturezaOperacao);



            // AsExpandable lets LinqKit expand the composed predicate so the Entity Framework
            // provider can translate it.
            var enNaturezaOperacao = enNatureza.AsExpandable().Where(predicate);
            switch (ordem) {
                case "NaturezaOperacao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        enNaturezaOperacao = enNaturezaOperacao.OrderBy(x => x.NaturezaOperacao);
                    else
                        enNaturezaOperacao = enNaturezaOperacao.OrderByDescending(x => x.NaturezaOperacao);
                    break;
                case "IntegracaoID":
                    if (direcaoOrdem == SortDirection.Ascending)
                        enNaturezaOperacao = enNaturezaOperacao.OrderBy(x => x.IntegracaoID);
                    else
                        enNaturezaOperacao = enNaturezaOperacao.OrderByDescending(x => x.IntegracaoID);
                    break;
                // The default order is CodNaturezaOperacao descending.
                default:
                    enNaturezaOperacao = enNaturezaOperacao.OrderByDescending(x => x.CodNaturezaOperacao).ThenBy(x => x.CodNaturezaOperacao);
                    break;
            }

            return enNaturezaOperacao;
        }
        #endregion
    }
}
