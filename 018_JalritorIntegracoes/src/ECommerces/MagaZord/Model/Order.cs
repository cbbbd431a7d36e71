/*
 * JSON shapes read by RetornaPedido and RetornaPedidos. Order wraps the full detail of one order,
 * whose items are grouped under tracking entries per carrier. OrderList wraps a page of
 * OrderInfoList summaries plus the overall total.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    class Order
    {
        public OrderInfo data { get; set; }
    }

    class OrderItem
    {
        public string descricao { get; set; }
        public int quantidade { get; set; }
        public decimal valorUnitario { get; set; }
        public string produtoDerivacaoCodigo { get; set; }
    }

    class ArrayPedidoRastreio
    {
        public string transportadoraNome { get; set; }
        public List<OrderItem> pedidoItem { get; set; }
    }

    class OrderInfo
    {
        public int id { get; set; }
        public string codigo { get; set; }
        public string dataHora { get; set; }
        /// <summary>
        /// Money values arrive as strings and are parsed with a point as decimal separator; a null
        /// valorFrete is read as no freight value.
        /// </summary>
        public string valorFrete { get; set; }
        public string valorDesconto { get; set; }
        public string valorTotal { get; set; }
        public int pessoaId { get; set; }
        public string formaPagamentoNome { get; set; }
        public string condicaoPagamentoNome { get; set; }
        /// <summary>
        /// Only the value 3 maps to an active order.
        /// </summary>
        public int pedidoSituacaoTipo { get; set; }        
        public string pedidoSituacaoDescricao { get; set; }
        public string nomeDestinatario { get; set; }
        public string logradouro { get; set; }
        public string numero { get; set; }
        public string bairro { get; set; }
        public string complemento { get; set; }
        public string cidadeNome { get; set; }
        public string estadoSigla { get; set; }
        /// <summary>
        /// Numeric, so leading zeros are lost and restored to 8 digits when the address is built.
        /// </summary>
        public int cep { get; set; }
        /// <summary>
        /// Each entry names a carrier and the items shipped with it; RetornaPedido flattens all
        /// entries into one item list.
        /// </summary>
        public List<ArrayPedidoRastreio> arrayPedidoRastreio { get; set; }
    }
    class OrderList
    {        
        public Orders data { get; set; }        
    }
    class Orders
    {
        public List<OrderInfoList> items { get; set; }
        /// <summary>
        /// Count over all pages, reported as TotalPedidos.
        /// </summary>
        public int total { get; set; }
    }

    class OrderInfoList
    {
        public int id { get; set; }
        public string codigo { get; set; }
        public string dataHora { get; set; }
        public string valorTotal { get; set; }
        public string pessoaNome { get; set; }
        public string pedidoSituacaoDescricao { get; set; }        
    }
}
