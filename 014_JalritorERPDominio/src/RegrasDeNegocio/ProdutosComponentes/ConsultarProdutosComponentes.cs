/*
 * Routes product-component queries to the module that owns the components: order items or
 * service-order products. The Origem value in the filter chooses the module. Both public methods
 * use the same switch and pass the shared context, filter and grid ordering to that module's
 * ConsultarComponentes. They return its list unchanged. An Origem outside the two enum cases
 * yields an empty list rather than an error.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes
{
    public class ConsultarProdutosComponentes
    {
        private DataBaseEntities _db { get; set; }

        /// <summary>
        /// An optional context lets the caller share one unit of work with the delegated query
        /// classes; without one, a new DataBaseEntities is created.
        /// </summary>
        public ConsultarProdutosComponentes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Returns whatever the chosen module's CarregarDados returns; the list created first is
        /// the result only for an unmatched origin.
        /// </summary>
        public List<MV_ProdutosComponentes> CarregarDados(MV_FiltrosProdutosComponentes mvFiltrosProdutosComponentes, MV_FiltrosOrdenacaoGridProdutosComponentes mvFiltrosOrdenacao)
        {
            List<MV_ProdutosComponentes> mvProdutosComponentes = new List<MV_ProdutosComponentes>();

            switch (mvFiltrosProdutosComponentes.Origem)
            {
                case Enumerados.Origem.PedidosItens:
                    mvProdutosComponentes = new Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes.ConsultarComponentes(_db).CarregarDados(mvFiltrosProdutosComponentes, mvFiltrosOrdenacao);
                    break;
                case Enumerados.Origem.OrdensServicosProdutos:
                    mvProdutosComponentes = new Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicos.Produtos.Componentes.ConsultarComponentes(_db).CarregarDados(mvFiltrosProdutosComponentes, mvFiltrosOrdenacao);
                    break;
                // A value outside the enum, such as a cast 0, falls here and leaves the empty list
                // in place.
                default:
                    break;
            }

            return mvProdutosComponentes;
        }

        /// <summary>
        /// Same dispatch as CarregarDados, but calls each module's CarregarComponentesProduto with
        /// the same filter and ordering.
        /// </summary>
        public List<MV_ProdutosComponentes> CarregarComponentesProduto(MV_FiltrosProdutosComponentes mvFiltrosProdutosComponentes, MV_FiltrosOrdenacaoGridProdutosComponentes mvFiltrosOrdenacao)
        {
            List<MV_ProdutosComponentes> mvProdutosComponentes = new List<MV_ProdutosComponentes>();

            switch (mvFiltrosProdutosComponentes.Origem)
            {
                case Enumerados.Origem.PedidosItens:
                    mvProdutosComponentes = new Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes.ConsultarComponentes(_db).CarregarComponentesProduto(mvFiltrosProdutosComponentes, mvFiltrosOrdenacao);
                    break;
                case Enumerados.Origem.OrdensServicosProdutos:
                    mvProdutosComponentes = new Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicos.Produtos.Componentes.ConsultarComponentes(_db).CarregarComponentesProduto(mvFiltrosProdutosComponentes, mvFiltrosOrdenacao);
                    break;
                default:
                    break;
            }

            return mvProdutosComponentes;
        }
    }    
}
