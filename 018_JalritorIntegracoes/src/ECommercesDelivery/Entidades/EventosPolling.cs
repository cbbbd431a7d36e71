/*
 * Event read by polling: event and order ids, status text, creation time, and cancellation origin
 * and reason; PedidoFiltros keeps a list of these.
 */
using System;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class EventosPolling
    {
        #region Atributos
        public string IdEvento { get; set; }
        public string IdPedido { get; set; }
        public string Status { get; set; }
        public DateTime DataCriacao { get; set; }
        public string OrigemCancelamento { get; set; }
        public string MotivoCancelamento { get; set; }
        #endregion
    }
}
