/*
 * Order summary from the order list. NomeCliente and TelefoneCliente are filled in by
 * RetornaPedidos from a separate client lookup.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class OrdersResponse
    {
        public string code { get; set; }
        public string total { get; set; }
        public string status { get; set; }
        public int client_id { get; set; }
        public string updated_at { get; set; }
        public string NomeCliente { get; set; }
        public string TelefoneCliente { get; set; }
    }
}
