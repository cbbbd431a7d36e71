/*
 * Request body for changing order statuses: the API key plus a list of order id and status pairs,
 * with the list created empty so entries can be added directly.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    class AlterarStatusPedidoRequest
    {
        public AlterarStatusPedidoRequest()
        {
            dados = new List<AlterarStatusPedidoDadosRequest>();   
        }
        public string chave_api { get; set; }
        public List<AlterarStatusPedidoDadosRequest> dados { get; set; }
    }

    class AlterarStatusPedidoDadosRequest
    {
        public string id_pedido { get; set; }
        public string status { get; set; }
    }
}
