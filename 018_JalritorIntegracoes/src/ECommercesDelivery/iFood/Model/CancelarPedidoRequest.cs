/*
 * Body holding a cancellation code and free-text details.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Model
{
    class CancelarPedidoRequest
    {
        public string cancellationCode { get; set; }
        public string details { get; set; }
    }
}
