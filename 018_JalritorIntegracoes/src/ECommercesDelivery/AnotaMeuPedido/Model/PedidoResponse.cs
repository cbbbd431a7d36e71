using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    /// <summary>
    /// Classe que manipula o objeto para solicitaÃ§Ã£o de URL
    /// </summary>
    class PedidoResponse
    {
        /// <summary>
        /// Result flag; when it is false the errors list holds the details.
        /// </summary>
        public Boolean sucesso { get; set; }
        public List<object> erros { get; set; }
        public List<DadosPedidoResponse> dados { get; set; }
    }
}
