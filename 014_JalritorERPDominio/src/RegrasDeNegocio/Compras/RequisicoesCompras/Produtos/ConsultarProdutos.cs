/*
 * Builds a deferred query listing the products on a purchase requisition. Requisition items are
 * joined to their product and product group and projected into MV_Produtos rows, each with the
 * file name of the product's default image. The rows are then filtered either by requisition or by
 * the session user's unlinked items, and ordered by a named column. Every step shares the one
 * context held in _db.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Produtos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Produtos
{
    public class ConsultarProdutos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// When a context is passed in, the query runs against that caller's context; otherwise
        /// this instance creates its own.
        /// </summary>
        public ConsultarProdutos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_Produtos> CarregarDados(int codRequisicoesCompras, string ordem = "",
            SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Both joins are inner joins, so an item whose product or group has no matching row is
            // left out of the result.
            var dados = _db.TAB_RequisicoesComprasProdutos
                .Join(_db.TAB_Produtos, prc => prc.CodProdutos, prod => prod.Cod, (prc, prod) => new
                {
                    prc,
                    prod
                })
                .Join(_db.TAB_ProdutosGrupos, h => h.prod.CodProdutosGrupos, prg => prg.Cod, (h, prg) => new MV_Produtos()
                {
                    Cod = h.prc.Cod,
                    CodProdutos = h.prod.Cod,
                    CodRequisicoesCompras = h.prc.CodRequisicoesCompras,
                    CodUsuarios = h.prc.CodUsuarios,
                    Produto = h.prod.Descricao,
                    CodProdutosGrupos = prg.Cod,
                    UnidadeMedida = h.prod.UnidadeCompra,
                    Quantidade = h.prc.Quantidade,
                    Observacao = h.prc.Observacao,
                    NomeArquivo = _db.TAB_ProdutosImagens.Where(img => img.Padrao == true &&
                                    img.CodProdutos == h.prod.Cod)
                                    .Select(img => img.NomeArquivo)
                                    .FirstOrDefault() ?? string.Empty
                });

            // Starting from True lets the conditions below be chained with And.
            var where = PredicateBuilder.True<MV_Produtos>();
            // A positive code selects that requisition's items. Zero or a negative code selects
            // items with no requisition yet that belong to the session user.
            if (codRequisicoesCompras > 0)
                where = where.And(x => x.CodRequisicoesCompras == codRequisicoesCompras);
            else
                where = where.And(x => x.CodRequisicoesCompras == null && x.CodUsuarios == _db.SessionUser.Cod);

            // AsExpandable lets LinqKit expand the composed predicate so the query provider can
            // translate it.
            dados = dados.AsExpandable().Where(where);

            // Any other value of ordem, including the empty default, falls to the default case.
            switch (ordem)
            {
                case "Produto":
                    dados = direcaoOrdem == SortDirection.Ascending ? dados.OrderBy(x => x.Produto) : dados.OrderByDescending(x => x.Produto);
                    break;
                case "Grupo":
                    // Grupo sorts by group code, not by a group name.
                    dados = direcaoOrdem == SortDirection.Ascending ? dados.OrderBy(x => x.CodProdutosGrupos) : dados.OrderByDescending(x => x.CodProdutosGrupos);
                    break;
                case "UnidadeMedida":
                    dados = direcaoOrdem == SortDirection.Ascending ? dados.OrderBy(x => x.UnidadeMedida) : dados.OrderByDescending(x => x.UnidadeMedida);
                    break;
                case "Quantidade":
                    dados = direcaoOrdem == SortDirection.Ascending ? dados.OrderBy(x => x.Quantidade) : dados.OrderByDescending(x => x.Quantidade);
                    break;
                case "Observacao":
                    dados = direcaoOrdem == SortDirection.Ascending ? dados.OrderBy(x => x.Observacao) : dados.OrderByDescending(x => x.Observacao);
                    break;
                default:
                    // The default order is by product code, descending, whatever direcaoOrdem
                    // says.
                    dados = dados.OrderByDescending(x => x.CodProdutos).ThenBy(x => x.CodProdutos);
                    break;
            }

            // Nothing has run against the database yet, so callers can still page or filter
            // further.
            return dados;
        }
    }
}
