// The components of an order item and of a product, as the components screen (ConsultarProdutosComponentes)
// lists them: the item's components (TAB_PedidosItensComponentes) or, for a new item, the product's
// registered components (TAB_ProdutosComponentes), each with its available stock.
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes
{
    internal partial class ConsultarComponentes
    {
        /// <summary>
        /// The components of the order item filtros.CodItens (narrowed to one product and to a
        /// text of its description when given).
        /// </summary>
        public List<MV_ProdutosComponentes> CarregarDados(MV_FiltrosProdutosComponentes filtros, MV_FiltrosOrdenacaoGridProdutosComponentes mvFiltrosOrdenacao)
        {
            var componentes = (from comp in _db.TAB_PedidosItensComponentes
                               from prod in _db.TAB_Produtos.Where(p => p.Cod == comp.CodProdutos)
                               where comp.CodPedidosItens == filtros.CodItens
                               select new MV_ProdutosComponentes
                               {
                                   Cod = comp.Cod,
                                   CodItens = comp.CodPedidosItens,
                                   CodProdutos = comp.CodProdutos,
                                   Produto = prod.Descricao,
                                   ControlarGrade = (byte)(prod.ControlarGrade ?? 0),
                                   ControlarLote = (byte)(prod.ControlarLote ?? 0),
                                   Quantidade = comp.Quantidade ?? 0,
                                   LoteGrade = comp.Lote,
                                   Imprimir = comp.Imprimir ?? false,
                                   Origem = Enumerados.Origem.PedidosItens
                               }).ToList();
            return Finaliza(componentes, filtros, mvFiltrosOrdenacao);
        }

        /// <summary>
        /// The registered components of the product filtros.CodProdutos (TAB_ProdutosComponentes),
        /// not yet saved on the item (Cod 0).
        /// </summary>
        public List<MV_ProdutosComponentes> CarregarComponentesProduto(MV_FiltrosProdutosComponentes filtros, MV_FiltrosOrdenacaoGridProdutosComponentes mvFiltrosOrdenacao)
        {
            return Finaliza(ComponentesProduto(_db, filtros, Enumerados.Origem.PedidosItens), filtros, mvFiltrosOrdenacao);
        }

        internal static List<MV_ProdutosComponentes> ComponentesProduto(DataBaseEntities db, MV_FiltrosProdutosComponentes filtros, Enumerados.Origem origem)
        {
            return (from pc in db.TAB_ProdutosComponentes
                    from prod in db.TAB_Produtos.Where(p => p.Cod == pc.CodComponentes)
                    where pc.CodProdutos == filtros.CodProdutos
                    select new MV_ProdutosComponentes
                    {
                        Cod = 0,
                        CodItens = filtros.CodItens,
                        CodProdutos = prod.Cod,
                        Produto = prod.Descricao,
                        ControlarGrade = (byte)(prod.ControlarGrade ?? 0),
                        ControlarLote = (byte)(prod.ControlarLote ?? 0),
                        Quantidade = pc.Quantidade ?? 0,
                        LoteGrade = string.Empty,
                        Imprimir = false,
                        Origem = origem
                    }).ToList();
        }

        /// <summary>
        /// Narrows by the description text, fills each component's available stock in the filter's
        /// company and sorts as the grid asks.
        /// </summary>
        internal List<MV_ProdutosComponentes> Finaliza(List<MV_ProdutosComponentes> componentes, MV_FiltrosProdutosComponentes filtros, MV_FiltrosOrdenacaoGridProdutosComponentes mvFiltrosOrdenacao)
        {
            if (!string.IsNullOrWhiteSpace(filtros.Produto))
                componentes = componentes.Where(c => (c.Produto ?? "").ToUpper().Contains(filtros.Produto.Trim().ToUpper())).ToList();

            var codProdutos = componentes.Select(c => c.CodProdutos).Distinct().ToList();
            if (codProdutos.Count > 0)
            {
                var saldos = new EstoqueDisponivel(_db).Query(new List<int> { filtros.CodEmpresas })
                    .Where(e => codProdutos.Contains(e.CodProdutos))
                    .ToList();
                foreach (var componente in componentes)
                    componente.EstoqueDisponivel = saldos.Where(s => s.CodProdutos == componente.CodProdutos).Sum(s => s.Saldo);
            }

            AplicaOrdenacao(ref componentes, mvFiltrosOrdenacao ?? new MV_FiltrosOrdenacaoGridProdutosComponentes());
            return componentes;
        }
    }
}
