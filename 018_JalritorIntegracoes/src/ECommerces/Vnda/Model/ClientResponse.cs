/*
 * Client fields from the clients endpoint. Vnda joins first and last name, joins area code and
 * phone, and prefers cpf over cnpj.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class ClientResponse
    {
        public string first_name { get; set; }
        public string last_name { get; set; }
        public string phone_area { get; set; }
        public string phone { get; set; }
        public string email { get; set; }
        public string cpf { get; set; }
        public string cnpj { get; set; }
    }
}
