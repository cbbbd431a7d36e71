/*
 * Front object for this delivery integration. Each public call builds a new worker from the
 * Metodos namespace with the shared configuration and passes the request to it. Products, product
 * groups and card brands are sent through it. Products can also be associated and listed, groups
 * listed by description, and orders listed and given new statuses. The constructor normalizes the
 * web service address once, and every worker created later gets that same configuration instance.
 */
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido
{
    public class AnotaMeuPedido
    {
        private ECommerceDeliveryConfiguracao _configuracao;

        /// <summary>
        /// A single trailing slash is removed from WebService, so "api/v1/" becomes "api/v1". The
        /// change is written into the passed configuration object itself, so the caller's instance
        /// changes too.
        /// </summary>
        public AnotaMeuPedido(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
            if (_configuracao.WebService.EndsWith("/")) _configuracao.WebService = _configuracao.WebService.Remove(_configuracao.WebService.LastIndexOf("/"));
        }

        /// <summary>
        /// Options are sent only after the product comes back with a non-blank
        /// CodigoProdutoIntegracao. The ERP360 adjustment runs first, and only when stock sending
        /// is enabled. Pizzas and then complements follow, each through its own ProdutoOpcional
        /// worker and only when its list has entries.
        /// </summary>
        public Produto IntegrarProduto(Produto produto)
        {
            Metodos.Produto objetoProduto = new Metodos.Produto(_configuracao);
            produto = objetoProduto.Integrar(produto);

            if (!string.IsNullOrWhiteSpace(produto.CodigoProdutoIntegracao))
            {
                //Tratamento para ERP360
                if (_configuracao.SistemaIntegracao == ECommercesConversorEntidades.Enumerados.SistemaIntegracao._ERP360 && _configuracao.EnviarEstoqueProduto == true)
                    Metodos.AnotaMeuPedidoHelper.AjustaProdutoOpcionais(produto);

                //Integrar Pizzas nos produtos
                if (produto.Pizzas.Count > 0)
                    new Metodos.ProdutoOpcional(_configuracao).Integrar(produto.Pizzas);

                //Integrar Complementos nos Produtos
                if (produto.Complementos.Count > 0)
                    new Metodos.ProdutoOpcional(_configuracao).Integrar(produto.Complementos);
            }
            return produto;
        }

        public void IntegrarProdutoGrupo(ProdutoGrupo produtoGrupo)
        {
            new Metodos.ProdutoGrupo(_configuracao).Integrar(produtoGrupo);
        }

        public void IntegrarBandeiraCartao(BandeiraCartao bandeiraCartao)
        {
            new Metodos.BandeiraCartao(_configuracao).Integrar(bandeiraCartao);
        }

        public void AssociarProduto(Produto produto)
        {
            new Metodos.Produto(_configuracao).Associar(produto);
        }

        public List<ProdutoIntegrado> RetornaProdutos(ProdutoIntegradoFiltros filtros)
        {
            return new Metodos.Produto(_configuracao).RetornaProdutos(filtros);
        }

        public List<ProdutoGrupo> RetornaProdutoGrupo(string descricao)
        {
            return new Metodos.ProdutoGrupo(_configuracao).RetornaProdutoGrupo(descricao);
        }

        public List<Pedido> RetornaPedidos(PedidoFiltros pedidoDeliveryFiltros)
        {
            return new Metodos.Pedido(_configuracao).RetornaPedidos(pedidoDeliveryFiltros);
        }

        public void AlterarStatusPedido(PedidoStatus pedidoDelivery)
        {
            new Metodos.Pedido(_configuracao).AlterarStatusPedido(pedidoDelivery);
        }
    }
}
