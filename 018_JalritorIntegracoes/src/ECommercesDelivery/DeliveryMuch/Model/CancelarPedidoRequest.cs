/*
 * Request and error shapes for the API, with snake_case property names matching the JSON fields.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Model
{
    internal class CancelarPedidoRequest
    {
        public string cancellation_description { get; set; }
    }

    internal class Error
    {
        public string title { get; set; }
        public string message { get; set; }
    }

    internal class ChangeAverageTimesRequest
    {
        public int delivery_time { get; set; }
        public int pickup_time { get; set; }
    }
}
