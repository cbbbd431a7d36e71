/*
 * Reply holding only a user id, kept as a string.
 */
namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class UserResponse
    {
        public string id { get; set; }
    }
}
