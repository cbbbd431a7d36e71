// The components of a service order's product line (TAB_OrdensServicosNewProdutosComponentes), the
// service-order side of the components screen (ConsultarProdutosComponentes).
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using ComponentesPedido = Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes.ConsultarComponentes;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicos.Produtos.Componentes
{
    /// <summary>
    /// Lists a service-order line's components in the components grid, either as saved on the line
    /// or as the product's registered components. Both paths hand the finished list to the order
    /// items' ConsultarComponentes.
    /// </summary>
    internal class ConsultarComponentes
    {
        private DataBaseEntities _db;

        public ConsultarComponentes(DataBaseEntities db = null)
        {
            // Without a context a new DataBaseEntities is opened. Passing one lets this class read
            // from the same context as its caller.
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The components of the service order's product line filtros.CodItens.
        /// </summary>
        public List<MV_ProdutosComponentes> CarregarDados(MV_FiltrosProdutosComponentes filtros, MV_FiltrosOrdenacaoGridProdutosComponentes mvFiltrosOrdenacao)
        {
            // The product is joined by CodProdutos as an inner join, so a component whose product
            // row is missing is left out. Only rows of the line filtros.CodItens are read, and the
            // query runs at ToList.
            var componentes = (from comp in _db.TAB_OrdensServicosNewProdutosComponentes
                               from prod in _db.TAB_Produtos.Where(p => p.Cod == comp.CodProdutos)
                               where comp.CodOrdensServicosNewProdutos == filtros.CodItens
                               select new MV_ProdutosComponentes
                               {
                                   // The product's nullable ControlarGrade and ControlarLote
                                   // become 0 when null. Imprimir always starts false, and Origem
                                   // tags every row as a service-order row.
                                   Cod = comp.Cod,
                                   CodItens = comp.CodOrdensServicosNewProdutos,
                                   CodProdutos = comp.CodProdutos,
                                   Produto = prod.Descricao,
                                   ControlarGrade = (byte)(prod.ControlarGrade ?? 0),
                                   ControlarLote = (byte)(prod.ControlarLote ?? 0),
                                   Quantidade = comp.Quantidade,
                                   LoteGrade = comp.Lote,
                                   Imprimir = false,
                                   Origem = Enumerados.Origem.OrdensServicosProdutos
                               }).ToList();
            // The rest of the work on the list is done by the order items'
            // ConsultarComponentes.Finaliza, on the same context and with the same filters and
            // grid ordering.
            return new ComponentesPedido(_db).Finaliza(componentes, filtros, mvFiltrosOrdenacao);
        }

        /// <summary>
        /// The registered components of the product filtros.CodProdutos, not yet saved on the line.
        /// </summary>
        public List<MV_ProdutosComponentes> CarregarComponentesProduto(MV_FiltrosProdutosComponentes filtros, MV_FiltrosOrdenacaoGridProdutosComponentes mvFiltrosOrdenacao)
        {
            // The product's registered components come from the order items' static
            // ComponentesProduto, tagged with the service-order origin.
            var componentes = ComponentesPedido.ComponentesProduto(_db, filtros, Enumerados.Origem.OrdensServicosProdutos);
            return new ComponentesPedido(_db).Finaliza(componentes, filtros, mvFiltrosOrdenacao);
        }
    }
}
