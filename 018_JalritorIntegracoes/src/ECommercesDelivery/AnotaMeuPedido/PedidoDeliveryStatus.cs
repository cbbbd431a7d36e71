namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido
{
    /// <summary>
    /// The ERP's delivery order states (StatusPedido numbers, as PedidoStatus.Status holds them)
    /// an order's status change is sent for; a pickup at the counter is the order concluded.
    /// </summary>
    internal static class PedidoDeliveryStatus
    {
        public const int EmPreparacao = (int)StatusPedido.EmPreparacao;
        public const int SaiuParaEntrega = (int)StatusPedido.SaiuParaEntrega;
        public const int Entregue = (int)StatusPedido.Entregue;
        public const int Cancelado = (int)StatusPedido.Cancelado;
        public const int EntregueRetiradaBalcao = (int)StatusPedido.Concluido;
    }
}
