/*
 * Merchant status body and the reply Administracao deserializes; reason is set only when closing.
 */
using Jalritor.Integracoes.ECommercesDelivery.iFood.Model;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Model
{
    class RestauranteStatusRequest
    {
        public string status { get; set; }
        public string reason { get; set; }
    }

    class RestauranteStatusResponse
    {
        public string menssage { get; set; }
    }
}
