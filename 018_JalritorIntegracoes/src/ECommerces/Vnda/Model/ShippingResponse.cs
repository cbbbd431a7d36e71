/*
 * Shipping address of an order, filled when GetOrder asks for include_shipping_address.
 * RetornaPedido copies it into Endereco, joins area code and phone with a space, and builds
 * EntregarPara from first and last name.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class ShippingResponse
    {
        public int id { get; set; }
        public string first_name { get; set; }
        public string last_name { get; set; }
        public string street_name { get; set; }
        public string street_number { get; set; }
        public string complement { get; set; }
        public string neighborhood { get; set; }
        public string city { get; set; }
        public string state { get; set; }
        public string zip { get; set; }
        public string first_phone_area { get; set; }
        public string first_phone { get; set; }
        public string reference { get; set; }
    }
}
