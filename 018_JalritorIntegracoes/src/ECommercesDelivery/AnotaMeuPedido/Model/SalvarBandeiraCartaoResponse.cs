/*
 * Result of saving card brands: a success flag and untyped errors.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    class SalvarBandeiraCartaoResponse
    {
        public bool sucesso { get; set; }
        public List<object> erros { get; set; }
    }
}
