/*
 * The test user request carries a site id; the reply returns a nickname and password.
 */
namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class TestUserResponse
    {
        public string nickname { get; set; }
        public string password { get; set; }
    }

    internal class TestUserRequest
    {
        public string site_id { get; set; }
    }
}
