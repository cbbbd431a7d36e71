/*
 * Entry point for the AnotaAi integration. It keeps a normalized base URL and a token. Each public
 * call builds a new Metodos.Pedido from them and delegates to it, so no state carries over between
 * calls.
 */
using Jalritor.Integracoes.ECommercesDelivery.Entidades;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaAi
{
    public class AnotaAi
    {
        private string _urlComunicacao;
        private string _token;
        public AnotaAi(string urlComunicacao, string token)
        {
            // A single trailing slash is dropped, so base/api/ becomes base/api. A second trailing
            // slash would remain.
            if (urlComunicacao.LastIndexOf("/") == urlComunicacao.Length - 1)
                _urlComunicacao = urlComunicacao.Remove(urlComunicacao.LastIndexOf("/"));
            else
                _urlComunicacao = urlComunicacao;

            _token = token;
        }

        public System.Collections.Generic.List<Entidades.Pedido> RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            Metodos.Pedido metPedido = new Metodos.Pedido(this._urlComunicacao, this._token);

            return metPedido.RetornaPedidos(pedidoFiltros);
        }

        public void AlterarStatusPedido(PedidoStatus pedidoDelivery)
        {
            Metodos.Pedido metPedido = new Metodos.Pedido(this._urlComunicacao, this._token);
            metPedido.AlterarStatusPedido(pedidoDelivery);
        }
    }
}
