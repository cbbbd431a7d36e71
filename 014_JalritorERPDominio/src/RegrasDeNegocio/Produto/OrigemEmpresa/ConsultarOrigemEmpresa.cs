/*
 * Builds a deferred query over the product origin per company table. It joins each row to its
 * product and company so the result carries their descriptions, narrows it by product and sorts it
 * by a column name sent by the caller. Nothing runs against the database until the caller
 * enumerates the returned IQueryable, so paging or counting can be added before execution.
 */
#region .

using LinqKit;
using Jalritor.Impostos;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.OrigemEmpresa.Entidades;
using System.Linq;
using System.Web;
using System.Web.UI.WebControls;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.OrigemEmpresa
{
    public class ConsultarOrigemEmpresa
    {
        /// <summary>
        /// Context used for every query; it may be shared with the caller.
        /// </summary>
        private DataBaseEntities db;

        #region .

        /// <summary>
        /// Reuses a given context so the query can join work already tracked in it, otherwise opens
        /// its own.
        /// </summary>
        public ConsultarOrigemEmpresa(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        #endregion

        #region .

        public IQueryable<MV_OrigemEmpresa> CarregaDados(FiltrosOrigemEmpresa filtros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Both joins are inner joins, so an origin row whose product or company is missing is
            // dropped. Origem is cast to int to fit MV_OrigemEmpresa.
            var consulta = db.TAB_ProdutosOrigemEmpresa.Join(db.TAB_Produtos, ori => ori.CodProdutos, prod => prod.Cod,
                (ori, prod) => new
                {
                    ori,
                    prod
                })
                .Join(db.TAB_Empresas, h => h.ori.CodEmpresas, emp => emp.Cod,
                (h, emp) => new MV_OrigemEmpresa
                {
                    Cod = h.ori.Cod,
                    CodProdutos = h.ori.CodProdutos,
                    Produto = h.prod.Descricao,
                    CodEmpresas = h.ori.CodEmpresas,
                    Empresa = emp.Descricao,
                    Origem = (int)h.ori.Origem
                });

            // Starts from an always-true predicate so filters can be added with And; with no
            // filter set, every row passes.
            var predicate = LinqKit.PredicateBuilder.True<MV_OrigemEmpresa>();

            // A CodProdutos of zero or less means no product filter.
            if (filtros.CodProdutos > 0)
                predicate = predicate.And(x => x.CodProdutos == filtros.CodProdutos);

            // AsExpandable lets LinqKit inline the built predicate so the provider can translate
            // it.
            consulta = consulta.AsExpandable().Where(predicate);

            // Column names are matched exactly, case included.
            switch (ordem)
            {
                // DescricaoOrigem is computed in memory, so the sort uses the numeric Origem code
                // instead, which follows enum order rather than alphabetical order of the
                // descriptions.
                case "DescricaoOrigem":
                    consulta = direcaoOrdem == SortDirection.Ascending ? consulta.OrderBy(x => x.Origem) : consulta.OrderByDescending(x => x.Origem);
                    break;
                case "CodEmpresas":
                    consulta = direcaoOrdem == SortDirection.Ascending ? consulta.OrderBy(x => x.CodEmpresas) : consulta.OrderByDescending(x => x.CodEmpresas);
                    break;
                case "Empresa":
                    consulta = direcaoOrdem == SortDirection.Ascending ? consulta.OrderBy(x => x.Empresa) : consulta.OrderByDescending(x => x.Empresa);
                    break;
                // Any other name, empty included, lists newest Cod first and ignores direcaoOrdem.
                default:
                    consulta = consulta.OrderByDescending(x => x.Cod);
                    break;
            }
            return consulta;
        }
        #endregion
    }

}
