namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Model
{
    /// <summary>
    /// Numeric status code paired with its readable description.
    /// </summary>
    internal class PedidoStatus
    {
        public int Status { get; set; }
        public string StatusDescricao { get; set; }
    }
}
