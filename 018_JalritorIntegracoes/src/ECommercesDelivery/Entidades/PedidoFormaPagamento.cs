/*
 * Payment form of an order: its type, its description and whether the online payment was approved.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoFormaPagamento
    {
        public TipoPagamentoDelivery TipoPagamento { get; set; }
        public string Descricao { get; set; }
        public bool PagamentoOnlineAprovado { get; set; }
    }
}
