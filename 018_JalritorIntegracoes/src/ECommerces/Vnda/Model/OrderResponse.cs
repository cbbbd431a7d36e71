/*
 * A single order as read by GetOrder, with its shipping address and line items. Money fields
 * arrive as strings and are parsed in Vnda with Decimal_SeparadorPonto. A null shipping_address
 * makes RetornaPedido skip the address and choose freight type 9.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class OrderResponse
    {
        public OrderResponse()
        {
            items = new List<Items>();
        }
        public string code { get; set; }
        public int client_id { get; set; }
        public string updated_at { get; set; }
        public string discount_price { get; set; }
        public string total { get; set; }
        public string status { get; set; }
        public string payment_method { get; set; }
        public string delivery_message { get; set; }
        public string shipping_price { get; set; }
        public string shipping_label { get; set; }
        public ShippingResponse shipping_address { get; set; }
        public List<Items> items { get; set; }
    }
    /// <summary>
    /// Order line: variant_id becomes the item's CodigoIntegracao, and quantity and price are
    /// parsed from strings.
    /// </summary>
    class Items
    {
        public int variant_id { get; set; }
        public string product_name { get; set; }
        public string quantity { get; set; }
        public string price { get; set; }
    }
}
