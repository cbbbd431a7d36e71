/*
 * Buyer contact data: e-mail, first and last name, and a Phone object.
 */
namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    public class BuyerOrder
    {
        public string email { get; set; }
        public string first_name { get; set; }
        public string last_name { get; set; }
        public Phone phone { get; set; }
    }
}
