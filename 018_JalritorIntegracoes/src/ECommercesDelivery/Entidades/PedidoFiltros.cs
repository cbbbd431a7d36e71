/*
 * Filters for order lookups: polled events whose order data must be fetched, the ids of orders to
 * integrate, and search criteria.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoFiltros
    {
        /// <summary>
        /// Creates all three members, so none of them is null on a new instance.
        /// </summary>
        public PedidoFiltros()
        {
            Pesquisa = new PedidoDeliveryFiltrosPesquisa();
            EventosPesquisarDados = new List<EventosPolling>();
            IdPedidosIntegrar = new List<string>();
        }
        public List<EventosPolling> EventosPesquisarDados { get; set; }
        public PedidoDeliveryFiltrosPesquisa Pesquisa { get; set; }
        public List<string> IdPedidosIntegrar { get; set; }
    }

    public class PedidoDeliveryFiltrosPesquisa
    {
        /// <summary>
        /// Search criteria: a numeric status, the id of one order to open, and an optional date
        /// range.
        /// </summary>
        public int Status { get; set; }
        public string IdPedidoAbrir { get; set; }
        /// <summary>
        /// Nullable, so a search can leave out either bound of the date range.
        /// </summary>
        public System.DateTime? DataInicial { get; set; }
        public System.DateTime? DataFinal { get; set; }
    }
}
