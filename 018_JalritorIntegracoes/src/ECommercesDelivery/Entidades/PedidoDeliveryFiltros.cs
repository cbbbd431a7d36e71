/*
 * Filter for order queries made of an API key, a search object, a list of polled event records and
 * a list of order id strings. The constructor creates the search object and both lists, while the
 * key starts null.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoDeliveryFiltros
    {
        public PedidoDeliveryFiltros()
        {
            Pesquisa = new PedidoDeliveryFiltrosPesquisa();
            ListaEventoPesquisarDados = new List<EventosPollingRetorno>();
            IdPedidosIntegrar = new List<string>();
        }

        public string ChaveAPIAnotaMeuPedido { get; set; }

        public List<EventosPollingRetorno> ListaEventoPesquisarDados { get; set; }

        public PedidoDeliveryFiltrosPesquisa Pesquisa { get; set; }

        public List<string> IdPedidosIntegrar { get; set; }
    }
}
