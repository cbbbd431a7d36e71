/*
 * Holds a database context and reorders a list of product component rows for a grid by a column
 * name and sort direction. The constructor uses a supplied context or creates its own.
 * AplicaOrdenacao swaps the caller's list, through ref, for a newly sorted copy.
 */
using System.Collections.Generic;
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes
{
    internal partial class ConsultarComponentes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// When db is null, a new DataBaseEntities is created here, so the instance then holds a
        /// context that no caller passed in.
        /// </summary>
        public ConsultarComponentes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db =  new DataBaseEntities();
        }

        /// <summary>
        /// Because the list is passed by ref, the caller's variable ends up pointing to a new List,
        /// while other references to the original list keep the old order.
        /// </summary>
        internal void AplicaOrdenacao(ref List<MV_ProdutosComponentes> produtosComponentes, MV_FiltrosOrdenacaoGridProdutosComponentes mvFiltrosOrdenacao)
        {
            switch (mvFiltrosOrdenacao.Ordem)
            {
                // Keys match case-sensitively, so "cod" falls to the default branch. In every
                // named branch, any direction other than Ascending sorts descending.
                case "Cod":
                    if (mvFiltrosOrdenacao.DirecaoOrdem == SortDirection.Ascending)
                        produtosComponentes = produtosComponentes.OrderBy(x => x.Cod).ToList();
                    else
                        produtosComponentes = produtosComponentes.OrderByDescending(x => x.Cod).ToList();
                    break;
                case "Produto":
                    if (mvFiltrosOrdenacao.DirecaoOrdem == SortDirection.Ascending)
                        produtosComponentes = produtosComponentes.OrderBy(x => x.Produto).ToList();
                    else
                        produtosComponentes = produtosComponentes.OrderByDescending(x => x.Produto).ToList();
                    break;
                case "Quantidade":
                    if (mvFiltrosOrdenacao.DirecaoOrdem == SortDirection.Ascending)
                        produtosComponentes = produtosComponentes.OrderBy(x => x.Quantidade).ToList();
                    else
                        produtosComponentes = produtosComponentes.OrderByDescending(x => x.Quantidade).ToList();
                    break;
                // The "Lote" key sorts by the LoteGrade property.
                case "Lote":
                    if (mvFiltrosOrdenacao.DirecaoOrdem == SortDirection.Ascending)
                        produtosComponentes = produtosComponentes.OrderBy(x => x.LoteGrade).ToList();
                    else
                        produtosComponentes = produtosComponentes.OrderByDescending(x => x.LoteGrade).ToList();
                    break;
                // An unknown or null Ordem sorts by Cod descending and ignores DirecaoOrdem.
                default:
                    produtosComponentes = produtosComponentes.OrderByDescending(x => x.Cod).ToList();
                    break;
            }
        }
    }
}
