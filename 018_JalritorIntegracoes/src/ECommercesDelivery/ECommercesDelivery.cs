/*
 * Routes each delivery-platform operation to a client class chosen by the Tipo of the stored
 * ECommerceDeliveryConfiguracao. Every method switches on that type, builds a new client for the
 * call from the stored configuration, and returns or forwards that client's result. Types without
 * a case fall through: void methods do nothing, and the others return their starting value, which
 * is an empty list, an empty LojaStatus, or the input Produto. GerarTokenAcesso is the one method
 * that changes state: it replaces the stored configuration with the client's result, so every
 * later call on the same instance passes that new configuration. The AnotaAi client is built from
 * WebService and ChaveAcessoAnotaAi alone, not from the whole configuration.
 */
using System.Collections.Generic;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.iFood;

namespace Jalritor.Integracoes.ECommercesDelivery
{
    public class ECommercesDelivery
    {
        #region "Propriedades"

        /// <summary>
        /// Read by every method for its Tipo and handed to each client it builds. GerarTokenAcesso
        /// overwrites it for the iFood and DeliveryMuch types.
        /// </summary>
        private ECommerceDeliveryConfiguracao _configuracao { get; set; }

        #endregion "Propriedades"

        #region "Construtor"

        public ECommercesDelivery(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }

        #endregion "Construtor"

        #region "Métodos"

        #region "DeliveryProvider"

        #region "Token"

        /// <summary>
        /// For iFood and DeliveryMuch, the configuration returned by the client replaces the stored
        /// one, and that same object is returned. For any other type, the stored configuration
        /// comes back unchanged.
        /// </summary>
        public ECommerceDeliveryConfiguracao GerarTokenAcesso()
        {
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.iFood:
                    _configuracao = new iFood.iFood(_configuracao).GeraTokenAcesso();
                    break;

                case TipoECommerce.DeliveryMuch:
                    _configuracao = new DeliveryMuch.DeliveryMuch(_configuracao).GeraTokenAcesso();
                    break;
            }

            return _configuracao;
        }

        #endregion "Token"

        #region "Loja"

        /// <summary>
        /// Only DeliveryMuch has a case here. Only the fechar flag is passed on, and for any other
        /// type the call does nothing.
        /// </summary>
        public void AlterarStatusRestaurante(bool fechar, string motivo)
        {
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.DeliveryMuch:
                    new DeliveryMuch.DeliveryMuch(_configuracao).AlteraStatusRestaurante(fechar);
                    break;
            }
        }

        /// <summary>
        /// Starts from a new LojaStatus, so a type other than iFood gets an empty status object
        /// rather than null.
        /// </summary>
        public LojaStatus ConsultarStatusLoja()
        {
            LojaStatus lojaStatus = new LojaStatus();
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.iFood:
                    lojaStatus = new iFood.iFood(_configuracao).ConsultarStatusLoja();
                    break;
            }

            return lojaStatus;
        }

        /// <summary>
        /// Only DeliveryMuch has a case here. Both times are passed on exactly as given, with no
        /// check on their range.
        /// </summary>
        public void AlterarTemposMediosEntregaBusca(int tempoEntrega, int tempoRetirada)
        {
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.DeliveryMuch:
                    new DeliveryMuch.DeliveryMuch(_configuracao).AlterarTemposMediosEntregaBusca(tempoEntrega, tempoRetirada);
                    break;
            }
        }

        #endregion "Loja"

        #region "Produtos"

        /// <summary>
        /// For AnotaMeuPedido and iFood, the caller gets back whatever Produto the client returns.
        /// Any other type gets back the same instance it passed in.
        /// </summary>
        public Produto IntegrarProduto(Produto produtoDelivery)
        {
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.AnotaMeuPedido:
                    produtoDelivery = new AnotaMeuPedido.AnotaMeuPedido(_configuracao).IntegrarProduto(produtoDelivery);
                    break;
                case TipoECommerce.iFood:
                    produtoDelivery = new iFood.iFood(_configuracao).IntegrarProduto(produtoDelivery);
                    break;
            }
            return produtoDelivery;
        }
        #endregion "Produtos"

        #region "BandeiraCartao"

        /// <summary>
        /// Only AnotaMeuPedido has a case here, and nothing is returned to the caller.
        /// </summary>
        public void IntegrarBandeiraCartao(BandeiraCartao bandeiraCartaoDelivery)
        {
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.AnotaMeuPedido:
                    new AnotaMeuPedido.AnotaMeuPedido(_configuracao).IntegrarBandeiraCartao(bandeiraCartaoDelivery);
                    break;
            }
        }
        #endregion "BandeiraCartao"

        #region "ProdutoGrupo"


        /// <summary>
        /// Only AnotaMeuPedido has a case here. For every other type the call is a no-op.
        /// </summary>
        public void AssociarProduto(Produto produtoDelivery)
        {
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.AnotaMeuPedido:
                    new AnotaMeuPedido.AnotaMeuPedido(_configuracao).AssociarProduto(produtoDelivery);
                    break;
            }

        }
        #endregion "ProdutoGrupo"

        #region "Produtos"

        /// <summary>
        /// Only AnotaMeuPedido fills the list. Any other type gets the empty list created above.
        /// </summary>
        public List<ProdutoIntegrado> RetornaProdutos(ProdutoIntegradoFiltros filtros)
        {
            List<ProdutoIntegrado> produtosIntegrados = new List<ProdutoIntegrado>();
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.AnotaMeuPedido:
                    produtosIntegrados = new AnotaMeuPedido.AnotaMeuPedido(_configuracao).RetornaProdutos(filtros);
                    break;
            }

            return produtosIntegrados;

        }

        #endregion "Produtos"

        #region "ProdutoGrupo"

        /// <summary>
        /// Handled for AnotaMeuPedido and iFood. For any other type the group is not sent anywhere.
        /// </summary>
        public void IntegrarProdutoGrupo(ProdutoGrupo produtoGrupoDelivery)
        {
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.AnotaMeuPedido:
                    new AnotaMeuPedido.AnotaMeuPedido(_configuracao).IntegrarProdutoGrupo(produtoGrupoDelivery);
                    break;
                case TipoECommerce.iFood:
                    new iFood.iFood(_configuracao).IntegrarProdutoGrupo(produtoGrupoDelivery);
                    break;
            }
        }

        /// <summary>
        /// The two platforms filter on different arguments: AnotaMeuPedido receives only descricao,
        /// and iFood receives only codigoProdutoGrupoPaiIntegracao. A call such as
        /// RetornaProdutoGrupos("Bebidas") on iFood therefore passes the default value of the
        /// second parameter, and the description plays no part.
        /// </summary>
        public List<ProdutoGrupo> RetornaProdutoGrupos(string descricao, string codigoProdutoGrupoPaiIntegracao = "")
        {
            List<ProdutoGrupo> produtoGrupoDelivery = new List<ProdutoGrupo>();
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.AnotaMeuPedido:
                    produtoGrupoDelivery = new AnotaMeuPedido.AnotaMeuPedido(_configuracao).RetornaProdutoGrupo(descricao);
                    break;
                case TipoECommerce.iFood:
                    produtoGrupoDelivery = new iFood.iFood(_configuracao).RetornaProdutoGrupo(codigoProdutoGrupoPaiIntegracao);
                    break;
            }

            return produtoGrupoDelivery;
        }

        #endregion "ProdutoGrupo"

        #region "Pedido"

        /// <summary>
        /// This is one of the two operations that all four types handle. Any other type gets an
        /// empty list.
        /// </summary>
        public List<Pedido> RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            List<Pedido> pedidos = new List<Pedido>();
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.AnotaMeuPedido:
                    pedidos = new AnotaMeuPedido.AnotaMeuPedido(_configuracao).RetornaPedidos(pedidoFiltros);
                    break;
                case TipoECommerce.iFood:
                    pedidos = new iFood.iFood(_configuracao).RetornaPedidos(pedidoFiltros);
                    break;
                case TipoECommerce.AnotaAi:
                    // AnotaAi takes the endpoint and its own access key instead of the
                    // configuration object.
                    pedidos = new AnotaAi.AnotaAi(_configuracao.WebService, _configuracao.ChaveAcessoAnotaAi).RetornaPedidos(pedidoFiltros);
                    break;
                case TipoECommerce.DeliveryMuch:
                    pedidos = new DeliveryMuch.DeliveryMuch(_configuracao).RetornaPedidos(pedidoFiltros);
                    break;
            }
            return pedidos;

        }

        /// <summary>
        /// This is one of the two operations that all four types handle. AnotaAi is again built
        /// from WebService and ChaveAcessoAnotaAi.
        /// </summary>
        public void AlterarStatusPedido(PedidoStatus pedidoDelivery)
        {
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.AnotaMeuPedido:
                    new AnotaMeuPedido.AnotaMeuPedido(_configuracao).AlterarStatusPedido(pedidoDelivery);
                    break;
                case TipoECommerce.iFood:
                    new iFood.iFood(_configuracao).AlterarStatusPedido(pedidoDelivery);
                    break;
                case TipoECommerce.AnotaAi:
                    new AnotaAi.AnotaAi(_configuracao.WebService, _configuracao.ChaveAcessoAnotaAi).AlterarStatusPedido(pedidoDelivery);
                    break;
                case TipoECommerce.DeliveryMuch:
                    new DeliveryMuch.DeliveryMuch(_configuracao).AlterarStatusPedido(pedidoDelivery);
                    break;
            }
        }

        #endregion "Pedido"

        #region "Eventos Polling"

        /// <summary>
        /// Only iFood returns events. Any other type gets an empty list.
        /// </summary>
        public List<EventosPolling> RetornaEventosPolling()
        {
            List<EventosPolling> eventosPolling = new List<EventosPolling>();
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.iFood:
                    eventosPolling = new iFood.iFood(_configuracao).RetornaEventosPolling();
                    break;
            }
            return eventosPolling;
        }

        /// <summary>
        /// Hands the list as given to the iFood client's ConfirmarRecebimentoEventos. For any other
        /// type the call does nothing.
        /// </summary>
        public void ConfirmarRecebimentoEventoPolling(List<EventosPolling> eventosPolling)
        {
            switch (_configuracao.Tipo)
            {
                case TipoECommerce.iFood:
                    new iFood.iFood(_configuracao).ConfirmarRecebimentoEventos(eventosPolling);
                    break;
            }
        }

        #endregion "Eventos Polling"

        #region "Catalogos"

        /// <summary>
        /// Only iFood has a case here. Any other type gets an empty list.
        /// </summary>
        public List<Catalogo> RetornaCatalogos()
        {
            var catalogos = new List<Catalogo>();

            switch (_configuracao.Tipo)
            {
                case TipoECommerce.iFood:
                    catalogos = new iFood.iFood(_configuracao).RetornaCatagolos();
                    break;
            }

            return catalogos;
        }

        #endregion "Catalogos"
        #endregion "DeliveryProvider"
        #endregion "Métodos"
    }
}
