/*
 * Shape of a paged order list reply: paging data in meta and one ObjectPedido per order. Monetary
 * values are decimal. The creation date is required, while the expiry and modification dates are
 * nullable.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class GetPedidoResponse
    {
        public MetaResponse meta { get; set; }
        public List<ObjectPedido> objects { get; set; }
    }

    internal class ObjectPedido
    {
        public string cliente { get; set; }
        public DateTime data_criacao { get; set; }
        public DateTime? data_expiracao { get; set; }
        public DateTime? data_modificacao { get; set; }
        /// <summary>
        /// Typed as object, so these fields take whatever the deserializer produces for the JSON
        /// value.
        /// </summary>
        public object id_anymarket { get; set; }
        public object id_externo { get; set; }
        public int numero { get; set; }
        public decimal peso_real { get; set; }
        public string resource_uri { get; set; }
        public SituacaoResponse situacao { get; set; }
        public string utm_campaign { get; set; }
        public decimal valor_desconto { get; set; }
        public decimal valor_envio { get; set; }
        public decimal valor_subtotal { get; set; }
        public decimal valor_total { get; set; }
    }
}
