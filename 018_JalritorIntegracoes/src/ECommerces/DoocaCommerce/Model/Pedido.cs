/*
 * Order payloads read by RetornaPedidos and RetornaPedido. OrderList wraps one page of orders, and
 * its meta.total feeds TotalPedidos.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Model
{
    class OrderList
    {
        public List<Order> data { get; set; }
        public Meta meta { get; set; }
    }

    /// <summary>
    /// Money fields arrive as strings and are parsed with Decimal_SeparadorPonto. note stays an
    /// object and is turned into text only when it is not null.
    /// </summary>
    class Order
    {
        public int id { get; set; }
        public string total { get; set; }
        public string discount { get; set; }
        public string status { get; set; }
        public object note { get; set; }
        public string created_at { get; set; }
        public Customer customer { get; set; }
        public Address address { get; set; }
        public Payment payment { get; set; }
        public Shipping shipping { get; set; }
        public List<Item> items { get; set; }
        public bool has_shipping { get; set; }
    }
}
